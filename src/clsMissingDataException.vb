''' <summary>
''' Raised when a day's data for one detector cannot be read. Road and detector properties rethrow
''' it unchanged, so callers can catch it apart from clsCustomException and report DataDate and
''' DetectorNumber.
''' </summary>
Public Class clsMissingDataException
    Inherits System.Exception

    ''' <summary>
    ''' Holds the date a file is missing for.
    ''' </summary>
    ''' <remarks>If the date is missing for 8 detectors for a given station, say, tell the user which of the
    ''' 9 detectors is missing data for.  If 36 detectors are missing data, will the user really want to know
    ''' which 36 detectors for which data is missing?  How is this exception declared in an array of detectors?</remarks>
    Private m_dtDate As Date
    ''' <summary>
    ''' Holds the detector number for which data is missing.
    ''' </summary>
    ''' <remarks>Data per detector is missing on input, so stored in clsDataFile.</remarks>
    Private m_intDetector As Integer
    ''' <summary>
    ''' Holds a message string that informs the user of which day(s) data is missing for. and the detector 
    ''' for which data is missing.  Create in New().  Must be contained in a singe String
    ''' </summary>
    Private m_strMessage As String
    ''' <summary>
    ''' Holds a message string intended for debug and intended to provide technical information for debugging
    ''' purposes.  In general, this property should easily allow anyone to fix what ever went wrong, provided 
    ''' they know what went wrong.
    ''' </summary>
    Private m_strDiagnosticComments As String
    ''' <summary>
    ''' Holds the function name in which the error was thrown for development.
    ''' </summary>
    Private m_strCallingFunction As String

    ''' <summary>
    ''' Gets the date for which data is missing.
    ''' </summary>
    ''' <remarks>Do not need a property set here.</remarks>
    Public ReadOnly Property DataDate() As Date
        Get
            Return m_dtDate
        End Get
    End Property

    ''' <summary>
    ''' Gets the Detector number for which data is missing.
    ''' </summary>
    ''' <remarks>Do not need a property Set here.</remarks>
    Public ReadOnly Property DetectorNumber() As Integer
        Get
            Return m_intDetector
        End Get
    End Property

    ''' <summary>
    ''' Message is overridden and nothing is passed to the base constructor, so the text comes only
    ''' from m_strMessage. If msg was Nothing, Message is Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            Return m_strMessage
        End Get
    End Property

    ''' <summary>
    ''' Set a diagnostic/debug message of what when wrong.
    ''' </summary>
    ''' <remarks>This should be expanded for more information.  Too complicated for a comment.  The user does
    ''' not nessicarily care what parameters were wrong.  The application given to the developer is what fails.</remarks>
    Public Property DebugMessage() As String
        Get
            Return m_strDiagnosticComments
        End Get
        Set(ByVal Value As String)
            m_strDiagnosticComments = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the function name in which the exception was thrown.
    ''' </summary>
    Public Property CallingFunction() As String
        Get
            Return m_strCallingFunction
        End Get
        Set(ByVal Value As String)
            m_strCallingFunction = Value
        End Set
    End Property
    ''' <summary>
    ''' THis initializes the clsMissingDataException and instantiates member variables.  It provides
    ''' a way for objects and functions higher up in the call stack to input the afforementioned
    ''' information easily.  
    ''' </summary>
    ''' <param name="dt">The date for which the data is missing</param>
    ''' <param name="detnum">The detector name for which datais missing</param>
    ''' <param name="msg">The string containing the data values suspected to be missing, if any</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dt As Date, ByVal detnum As Integer, ByVal msg As String)
        'Instantiate the clsMissingDataexeptions member variables due to exception
        m_dtDate = dt
        m_intDetector = detnum
        m_strMessage = msg
    End Sub

    ''' <summary>
    ''' With this constructor DataDate keeps the default Date value and DetectorNumber stays 0, so
    ''' neither identifies the failing day or detector.
    ''' </summary>
    Public Sub New(ByVal msg As String)
        m_strMessage = msg
    End Sub

End Class

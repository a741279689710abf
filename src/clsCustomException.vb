''' <summary>
''' Exception carrying a caller-supplied message plus two settable strings, a diagnostic note and
''' the name of the throwing routine; Message is overridden to return the constructor's text, and
''' the note and routine name stay Nothing until set after construction.
''' </summary>
Public Class clsCustomException
    Inherits Exception

    Private m_strMessage As String
    Private m_strDiagnosticComments As String
    Private m_strCallingFunction As String

    Public Overrides ReadOnly Property Message() As String
        Get
            Return m_strMessage
        End Get
    End Property
    Public Property DebugMessage() As String
        Get
            Return Me.m_strDiagnosticComments
        End Get
        Set(ByVal Value As String)
            Me.m_strDiagnosticComments = Value
        End Set
    End Property
    Public Property CallingFunction() As String
        Get
            Return Me.m_strCallingFunction
        End Get
        Set(ByVal Value As String)
            Me.m_strCallingFunction = Value
        End Set
    End Property

    Public Sub New(ByVal msg As String)
        m_strMessage = msg

    End Sub

End Class

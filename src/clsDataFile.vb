' Wraps one zip archive of detector files whose name begins with an eight-digit date. The
' constructor lists the archive's entries once, keeping their names in archive order plus a
' name-to-index table, then reads the date from the file name. The properties answer every query
' from those two collections without reopening the archive. Failures become clsCustomException or
' clsMissingDataException, with a diagnostic note and the throwing routine set.
Imports System.IO

Public Class clsDataFile

    Private m_strFilePath As String
    Private m_strFileNames As ArrayList
    Private m_objZipTool As CDUnZipNET
    Private m_dtDate As Date
    Private m_intIndexLookup As Hashtable

    ''' <summary>
    ''' The listing runs before the date parse, so a missing or unreadable archive is reported ahead
    ''' of a bad name. The date comes from the first eight characters after the last backslash, read
    ''' as year, month, day: "C:\data\20050314.traffic" gives 2005-03-14.
    ''' </summary>
    Public Sub New(ByVal FileName As String)
        m_strFilePath = FileName
        Try
            GetFileList()
            Dim str As String = m_strFilePath.Substring(m_strFilePath.LastIndexOf("\") + 1)
            m_dtDate = New Date(str.Substring(0, 4), _
                                str.Substring(4, 2), _
                                str.Substring(6, 2))
        Catch e As System.IO.FileNotFoundException
            Dim ex As New clsMissingDataException("The file " & FileName & " does not exist.")
            ex.DebugMessage = "The system was attempting to locate a .traffic file you specified, " & _
                "and could not find it in the filesystem."
            ex.CallingFunction = "clsDataFile.New(byval FileName as String)"
            Throw ex
        Catch e As clsCustomException
            Throw e
        Catch ex As Exception
            Dim e As New clsCustomException("Date conversion error")
            e.DebugMessage = "The system was attempting to extract the date from the data files filename. " & _
                "Make sure the filename is in the correct format."
            e.CallingFunction = "clsDataFile.New(byval FileName as String)"
            Throw e
        End Try


    End Sub

    ''' <summary>
    ''' Asks the zip tool for the entry count, then selects each index in turn and records that
    ''' entry's name twice: in order in the list, and as a key mapped to its index. The 6000
    ''' capacities are only starting sizes. A repeated entry name makes Hashtable.Add throw, which
    ''' surfaces as the corrupt-archive error.
    ''' </summary>
    Private Sub GetFileList()
        Try
            m_objZipTool = New CDUnZipNET
            m_strFileNames = New ArrayList(6000)
            m_intIndexLookup = New Hashtable(6000)
            m_objZipTool.ZIPFile = m_strFilePath
            m_objZipTool.ActionDZ = UnZipNet.CDUnZipNET.DUZACTION.acioZIEnumerate
            Dim count As Integer = m_objZipTool.ReturnCount
            For i As Integer = 0 To count - 1
                m_objZipTool.UnZIPIndex = i
                m_objZipTool.ActionDZ = UnZipNet.CDUnZipNET.DUZACTION.acioZIInfo
                m_strFileNames.Add(m_objZipTool.zi_FileName)
                m_intIndexLookup.Add(m_objZipTool.zi_FileName, i)
            Next i
        Catch e As FileNotFoundException
            ' Rethrown untouched so the constructor can report it as missing data.
            Throw
        Catch e As Exception
            Dim ex As New clsCustomException(e.Message)
            ex.DebugMessage = "The system failed to get a list of files from the .traffic file.  It is most likely corrupt."
            ex.CallingFunction = "clsdatafile.getfilelist"
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Two instances are equal when their stored path strings match exactly, so paths differing
    ''' only in case or form compare unequal.
    ''' </summary>
    Public Overloads Function Equals(ByVal objCompareTo As clsDataFile) As Boolean

        If objCompareTo.m_strFilePath = m_strFilePath Then
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property AvailableDetectors() As ArrayList
        Get
            Dim aReturnList As New ArrayList
            For Each item As String In m_strFileNames
                Dim i As Integer
                ' Everything from the first dot is dropped, so "12.c30" and "12.o30" both give
                ' detector 12, listed once. Names without a dot and non-numeric names are skipped.
                If item.IndexOf(".") < 0 Then Continue For
                Dim DetectorName As Object = item.Remove(item.IndexOf("."), item.Length - item.IndexOf("."))

                If IsNumeric(DetectorName) Then
                    i = Convert.ToInt32(DetectorName)
                    If Not aReturnList.Contains(i) Then aReturnList.Add(i)
                Else
                    'this is a hack to fix some bad data
                    Console.WriteLine(DetectorName)
                    i = 0

                End If
            Next
            ' Detectors appear in the order of their first entry in the archive.
            Return aReturnList
        End Get
    End Property

    Public ReadOnly Property ZipTool() As CDUnZipNET
        Get
            Return m_objZipTool
        End Get
    End Property

    ''' <summary>
    ''' Default property, so a data file can be indexed directly by detector number. When both
    ''' 12.c30 and 12.o30 exist, c30 wins because it is tested first; the lookups are
    ''' case-sensitive.
    ''' </summary>
    Default Public ReadOnly Property OccupancyFormat(ByVal DetectorNumber As Integer) As String
        Get
            Dim format As String
            If m_intIndexLookup.Contains(CStr(DetectorNumber) & ".c30") Then
                format = "c30"
            ElseIf m_intIndexLookup.Contains(CStr(DetectorNumber) & ".o30") Then
                format = "o30"
            Else
                Dim e As New clsMissingDataException(m_dtDate, _
                                                     DetectorNumber, _
                                                     "The occupancy data for detector number " & DetectorNumber & _
                                                     " doesn't exist.")
                e.DebugMessage = "The system attempted to determine the occupancy format of the detector, " & _
                    "but there is no occupancy data for this detector. Check for existance first."
                e.CallingFunction = "clsDataFile.OccupancyFormat"
                Throw e
            End If
            Return format

        End Get
    End Property

    ''' <summary>
    ''' Returns the position recorded during enumeration for an exact entry name such as "12.o30",
    ''' or -1 when the name is absent.
    ''' </summary>
    Public ReadOnly Property GetFileIndex(ByVal DetectorName As String) As Integer
        Get
            Dim value As Object = m_intIndexLookup.Item(DetectorName)
            If value Is Nothing Then
                value = -1
            End If
            Return CInt(value)
        End Get
    End Property

    Public ReadOnly Property DataDate() As Date
        Get
            Return m_dtDate
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return m_strFilePath
        End Get
    End Property

End Class

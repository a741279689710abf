Option Strict On

Imports System.Math
Imports System.DateTime
Imports System.Convert

''' <summary>
''' One detector's readings, read day by day from the zip archives of referenced clsDataFile
''' objects. Each day from StartDate to EndDate needs a referenced file whose DataDate equals that
''' day, or reading stops with clsMissingDataException.
''' </summary>
Public Class clsDetector

#Region " Imports and Global Declarations "

    ''' <summary>
    ''' Declares the station number with which the object is identified with.
    ''' </summary>
    ''' <remarks>The station nummber and date range combine to uniquely identify 
    ''' a detector object.  Traffic File nameing is perculiar to this and has a 
    ''' composite number that is relevant to the input file.  see strFileName.
    ''' </remarks>
    Private m_intDetectorNumber As Integer

    ''' <summary>
    ''' Sample interval in seconds.
    ''' </summary>
    Private m_intSampleInterval As Short

    Private m_dtStartDate As Date
    Private m_dtEndDate As Date

    ''' <summary>
    ''' Filled only by ReferenceDataFile, in call order and without duplicate checks. GetDataFileRef
    ''' takes the first file with a matching date.
    ''' </summary>
    Private m_objDataFiles As ArrayList

    Private m_blnNegate As Boolean

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Constructor that instantiates the detector with a number and a date range.
    ''' </summary>
    ''' <param name="DetectorNumber">Detector Number</param>
    ''' <param name="StartDate">Start date of the analysis period</param>
    ''' <param name="EndDate">End date of the analysis period</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal DetectorNumber As Integer, ByVal StartDate As Date, ByVal EndDate As Date)

        m_intDetectorNumber = DetectorNumber
        m_dtStartDate = StartDate
        m_dtEndDate = EndDate
        ' Always 30, since no member changes it. The constants 2880 and 5760 below are tied to
        ' this value.
        m_intSampleInterval = 30
        m_blnNegate = False
        m_objDataFiles = New ArrayList()

    End Sub

    ''' <summary>
    ''' Constructor that instantiates the station with a name and concise data.
    ''' </summary>
    ''' <param name="DetectorNumber">Detector Number</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal DetectorNumber As Integer)



        m_intDetectorNumber = DetectorNumber
        m_intSampleInterval = 30
        m_blnNegate = False
        m_objDataFiles = New ArrayList()

    End Sub

#End Region

#Region " Functions "


    ''' <summary>
    ''' Associates a data file object with the detector if it contains the file
    ''' information that applies to the detector.
    ''' </summary>
    ''' <param name="DataFile">The data file object reference that is to be added 
    ''' to the referece list</param>
    ''' <remarks>This method does intensive checking and is expected to be called in a loop 
    ''' while total data files are looped through and assigned.</remarks>
    Public Function ReferenceDataFile(ByVal DataFile As clsDataFile) As Boolean


        'Check to see if the data file object's file list contains the given file name
        'This can be modified later to extend to multiple file name types under a scheme
        'XX_ZZZ.extension where XX is the related file number, ZZZ is the related detecotr number
        'and extension identifies the file contents (or format) 
        If DataFile.GetFileIndex( _
            Me.m_intDetectorNumber _
            & ".v30") > -1 OrElse _
            DataFile.GetFileIndex(Me.m_intDetectorNumber & ".c30") > -1 OrElse _
            DataFile.GetFileIndex(Me.m_intDetectorNumber & ".o30") > -1 Then
            ' The file is kept if its archive lists any of "<number>.v30", "<number>.c30" or
            ' "<number>.o30", e.g. "12.v30" for detector 12. Referencing the same file twice
            ' stores it twice.
            Me.m_objDataFiles.Add(DataFile)
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Logically disconects the given data file object from this detector.
    ''' </summary>
    ''' <param name="DataFile">The datafile object that refers to a data file that is to no longer be considere
    ''' by the used to be in the analysis.</param>
    ''' <remarks>There must be a data file reference for this to work with.</remarks>
    Public Sub RemoveDataFile(ByVal DataFile As clsDataFile)
        ' ArrayList.Remove takes out only the first matching entry and does nothing if none
        ' matches.
        m_objDataFiles.Remove(DataFile)
    End Sub


    ''' <summary>
    ''' Returns every calendar day from StartDate to EndDate inclusive, with the time of day
    ''' dropped. For example, 23:00 one day to 01:00 the next gives two days. If EndDate is earlier
    ''' than StartDate the list is empty and no exception is raised.
    ''' </summary>
    Private Function GetDates() As ArrayList
        Dim dates As New ArrayList
        Dim start As Date = m_dtStartDate.Date
        Dim [end] As Date = m_dtEndDate.Date

        Try
            While start <= [end]
                dates.Add(start)
                start = start.AddDays(1)
            End While

            Return dates

        Catch e As System.Exception
            Dim ce As New clsCustomException(e.Message)
            ce.DebugMessage = "A date operation failed.  Probably because the start " & _
                "date is before the end date."
            ce.CallingFunction = "clsDetector.GetDates"

            Throw ce
        End Try

    End Function


    ''' <summary>
    ''' Gets the datafile object, which contains a traffic data file object for the specific date.
    ''' </summary>
    ''' <param name="dt">The date for which the traffic data filename is desired.</param>
    ''' <returns></returns>
    ''' <remarks>Returns Nothing if no data file for the given date is referenced by this detector.</remarks>
    Private Function GetDataFileRef(ByVal dt As Date) As clsDataFile

        ' Returns Nothing when no referenced file has the date.
        Dim datafile As clsDataFile

        For Each datafile In Me.m_objDataFiles

            ' dt.Date is midnight, so a DataDate carrying a time of day never matches.
            If dt.Date = datafile.DataDate Then
                GetDataFileRef = datafile
                Exit For
            End If
        Next


    End Function

    ''' <summary>
    ''' Compares clsDetector objects for equality by detector number.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Function Equals(ByVal objCompareTo As clsDetector) As Boolean
        ' Shadows only adds a clsDetector overload. Equals(Object) and GetHashCode are unchanged,
        ' so ArrayList.Contains and Remove still compare references. A Nothing argument throws
        ' NullReferenceException.
        If objCompareTo.DetectorNumber = m_intDetectorNumber Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the necessary size of the detector data arrays.
    ''' </summary>
    ''' <param name="StartDate">
    ''' The start date of the range to analyize
    ''' </param>
    ''' <param name="EndDate">
    ''' The last date in the data range
    ''' </param>
    ''' <param name="SampleInterval">
    ''' The number of seconds in each interval.
    ''' </param>
    ''' <returns>An interger containing expected detecor data array sizes</returns>
    ''' <remarks>Might raise a range error</remarks>
    Public Shared Function DataArraySize(ByVal StartDate As Date _
        , ByVal EndDate As Date, ByVal SampleInterval As Integer) As Integer

        Try

            ' Worked example: midnight to the next midnight at interval 30 gives 86400 / 30 = 2880,
            ' minus 1 = 2879, the same upper bound the data properties allocate. CInt rounds halves
            ' to even, so 45 seconds gives 2 and 75 seconds also gives 2. An interval of 0 divides
            ' to infinity or NaN and CInt throws, which is wrapped here.
            Dim seconds As Integer = CInt(DateDiff(DateInterval.Second _
                , StartDate, EndDate))

            'This returns the expected number of datapoints
            Return CInt(seconds / SampleInterval) - 1

        Catch e As System.Exception
            Dim ce As New clsCustomException(e.Message)
            ce.CallingFunction = "clsDetector.DataArraySize"
            ce.DebugMessage = "Could not calculate the array size for the data span requested. " & _
                "The start date could be before the end date, or the sample interval is zero."

            Throw ce
        End Try
    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns an array of occupancy data values, corresponding to the detector, date range and sample interval.
    ''' If the detector isn't passed the date or more data is requested than is present in the file for the detector
    ''' object and supplied datafile object, a datamissing exception is thrown to be handled by the boundary handler.
    ''' </summary>
    ''' <remarks>Occupancy data is read directly as values of occupancy, 2 bytes per value.</remarks>
    Public ReadOnly Property OccupancyData() As Double()
        Get
            Dim counter As Integer
            Dim arrayindex As Integer = 0
            Dim bytes(1) As Byte
            Dim bytesToRead As Integer
            Dim startOffset As Integer
            Dim firstFile As Boolean = True
            Dim occSecondData() As Double
            Dim seconds As Integer
            Dim dataFile As clsDataFile
            Dim arrayDates As ArrayList
            Dim zip As CDUnZipNET
            Dim FileType As String

            Try

                seconds = CInt(DateDiff(DateInterval.Second, Me.m_dtStartDate, _
                    Me.m_dtEndDate))

                ' Byte offset into the first day's entry, at two bytes per value. A 06:00 start
                ' gives 21600 / 30 = 720 values, so 1440 bytes.
                startOffset = CInt(2 * (Me.m_dtStartDate.TimeOfDay.TotalSeconds / Me.m_intSampleInterval))

                ' The upper bound follows the same rule as DataArraySize. For example, 06:00 to
                ' 06:12 is 720 seconds, so 24 values.
                occSecondData = New Double(CInt(seconds / Me.m_intSampleInterval) - 1) {}

                ' Bytes still to read across all days, at two per value: 48 for the 24 values
                ' above.
                bytesToRead = CInt(seconds / Me.m_intSampleInterval) * 2

                'Outermost loop depends on the file collection
                arrayDates = GetDates()

                ' Days are read in order and values are appended at arrayindex, so the array holds
                ' the range end to end.
                For Each d As Date In arrayDates

                    dataFile = GetDataFileRef(d)


                    ' A missing day stops the whole read, and values already read are discarded
                    ' with the array.
                    If dataFile Is Nothing Then
                        Dim mde As New clsMissingDataException(d, m_intDetectorNumber, _
                                    "The .traffic file for " & d.ToShortDateString & " could not be found.")

                        mde.DebugMessage = "The system tried to get occupancy data for a particular " & _
                            "date, but no data file was referenced for this date (for this detector)."
                        mde.CallingFunction = "clsDetector.OccupancyData"

                        Throw mde
                    End If

                    ' The default property of clsDataFile supplies the entry extension used below.
                    ' Only "c30" and "o30" are converted.
                    FileType = dataFile(Me.m_intDetectorNumber)

                    zip = dataFile.ZipTool

                    If firstFile Then

                        'Initualize items that retrieve from the c30 and v30 files

                        'The count is in bytes.  Set it for the intial array load.
                        'And subsequent array loads handle the possibility of readind a partial byte.
                        'another reason to enforce that store format
                        'from the c30 and v30 on disk is by 30-second value.

                        zip.StartingOffset = startOffset
                        zip.StartingOffsetH = 0
                        zip.MemoryBlockSizeH = 0
                        ' 5760 is the offset startOffset reaches at 24:00 (2 × 86400 /
                        ' 30), so the first day is read at most from the offset to its end. With
                        ' the example, Min(48, 5760 - 1440) = 48.
                        zip.MemoryBlockSize = Min(bytesToRead, 5760 - startOffset)
                        firstFile = False
                    Else

                        ' Later days start at their first byte and supply at most a full day.
                        zip.MemoryBlockSize = Min(5760, bytesToRead)
                        zip.StartingOffset = 0
                        'Truncate the file for the moving image
                    End If

                    zip.Filespec = CStr(Me.m_intDetectorNumber) & "." & _
                        FileType

                    zip.UnZIPIndex = dataFile.GetFileIndex(CStr(Me.m_intDetectorNumber) & "." & _
                        FileType)

                    ' ReferenceDataFile only checked for any of the three extensions, so the entry
                    ' chosen for this day may still be absent.
                    If zip.UnZIPIndex = -1 Then
                        'File is not there, raise a MissingDataException
                        Throw New clsMissingDataException(d, m_intDetectorNumber, _
                                "The occupancy data for this detector is missing.")
                    End If

                    'Set the acttion to memory getting.
                    zip.ActionDZ = CDUnZipNET.DUZACTION.UNZIP_FILETOMEM

                    ' Steps two bytes per value. The bytes are swapped before BitConverter, so on
                    ' a little-endian machine the first byte of each pair in the file is the high
                    ' byte.
                    For counter = 0 To zip.MemoryBlockSize - 1 Step 2
                        bytes(0) = zip.MemoryBlock(counter + 1)
                        bytes(1) = zip.MemoryBlock(counter)

                        If FileType = "c30" Then

                            occSecondData(arrayindex) = BitConverter.ToInt16(bytes, 0) / 18
                        ElseIf FileType = "o30" Then
                            occSecondData(arrayindex) = BitConverter.ToInt16(bytes, 0) / 10
                        End If

                        ' A value outside 0 to 100 is replaced by -1, so it cannot be mistaken for
                        ' a real occupancy.
                        If occSecondData(arrayindex) > 100 OrElse occSecondData(arrayindex) < _
                            0 Then
                            occSecondData(arrayindex) = -1
                        End If

                        arrayindex += 1
                    Next

                    ' Whatever this day supplied is taken off the total, so the last day reads
                    ' only what remains.
                    bytesToRead -= zip.MemoryBlockSize
                Next
                Return occSecondData
            Catch ce As clsCustomException
                Throw ce
            Catch mde As clsMissingDataException
                Throw mde
            Catch ex As Exception

                Dim ce As New clsCustomException(ex.Message)
                ce.DebugMessage = "Could not get data from the .traffic file.  Perhaps the data " & _
                    "is corrupt, or of a different format."
                ce.CallingFunction = "clsDetector.OccupancyData"
                Throw ce
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Gets/Sets a volume array from the traffic data file corresponding to the Detector,
    ''' start date, end date and sample interval.  If the detector isn't passed the date or
    ''' more data is requested than is present in the file for the detector object and supplied
    ''' datafile object a datamissing exception is thrown to be handled by the boundary handler.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This is a read only property</remarks>
    Public ReadOnly Property VolumeData() As Short()
        Get
            Dim counter As Integer

            Dim firstFile As Boolean = True
            Dim seconds As Integer
            Dim tempVolumeArray() As Short
            Dim arrayindex As Integer = 0
            Dim myBytesToRead As Integer
            Dim myStartOffset As Integer
            Dim myDataFile As clsDataFile
            Dim arrayDates As ArrayList
            Dim myZip As CDUnZipNET

            Try

                seconds = CInt(DateDiff(DateInterval.Second, m_dtStartDate, m_dtEndDate))

                ' Same offset rule as occupancy but at one byte per value, so a 06:00 start gives
                ' 720.
                myStartOffset = CInt(m_dtStartDate.TimeOfDay.TotalSeconds / m_intSampleInterval)
                tempVolumeArray = New Short(CInt(seconds / Me.m_intSampleInterval) - 1) {}

                myBytesToRead = CInt(seconds / Me.m_intSampleInterval)

                'Outermost loop depends on the file collection
                arrayDates = GetDates()


                For Each d As Date In arrayDates

                    myDataFile = GetDataFileRef(d)

                    If myDataFile Is Nothing Then
                        Dim mde As New clsMissingDataException(d, m_intDetectorNumber, _
                                "The .traffic file for " & d.ToShortDateString & " could not be found.")

                        mde.DebugMessage = "The system tried to get volume data for a particular " & _
                            "date, but no data file was referenced for this date."
                        mde.CallingFunction = "clsDetector.VolumeData"

                        Throw mde
                    End If

                    myZip = myDataFile.ZipTool


                    If firstFile Then

                        'Initualize items that retrieve from the c30 and v30 files

                        myZip.StartingOffset = myStartOffset
                        myZip.StartingOffsetH = 0
                        myZip.MemoryBlockSizeH = 0
                        ' 2880 is the offset myStartOffset reaches at 24:00 (86400 / 30), so the first
                        ' day is read at most to its end.
                        myZip.MemoryBlockSize = Min(myBytesToRead, 2880 - myStartOffset)
                        firstFile = False
                    Else
                        myZip.MemoryBlockSize = Min(2880, myBytesToRead)
                        myZip.StartingOffset = 0
                        'Truncate the file for the moving image
                    End If

                    ' Volume always comes from the ".v30" entry, whatever the clsDataFile default
                    ' property names.
                    myZip.Filespec = CStr(Me.m_intDetectorNumber) & ".v30"

                    myZip.UnZIPIndex = myDataFile.GetFileIndex(CStr(Me.m_intDetectorNumber) & ".v30")

                    If myZip.UnZIPIndex = -1 Then
                        'File is not there, raise a MissingDataException
                        Throw New clsMissingDataException(d, m_intDetectorNumber, _
                                "The volume data for this detector is missing.")
                    End If

                    myZip.ActionDZ = CDUnZipNET.DUZACTION.UNZIP_FILETOMEM

                    For counter = 0 To myZip.MemoryBlockSize - 1
                        ' A byte widens to 0 to 255, so only the upper limit can reject a value.
                        ' Readings above 40 become -1.
                        tempVolumeArray(arrayindex) = myZip.MemoryBlock(counter)
                        If tempVolumeArray(arrayindex) > 40 OrElse tempVolumeArray(arrayindex) < 0 Then
                            tempVolumeArray(arrayindex) = -1
                        End If
                        arrayindex += 1
                    Next

                    myBytesToRead -= myZip.MemoryBlockSize
                Next
                Return tempVolumeArray

            Catch ce As clsCustomException
                Throw ce
            Catch mde As clsMissingDataException
                Throw mde
            Catch ex As Exception
                Dim ce As New clsCustomException(ex.Message)
                ce.DebugMessage = "Could not get data from the .traffic file.  Perhaps the data " & _
                    "is corrupt, or of a different format."
                ce.CallingFunction = "clsDetector.VolumeData"
                Throw ce
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Gets the detector number for which data is referenced.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Not available for modification</remarks>
    Public ReadOnly Property DetectorNumber() As Integer
        Get
            Return m_intDetectorNumber
        End Get
    End Property

    ''' <summary>
    ''' Gets/Sets the start date for analysis period.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartDate() As Date
        Get
            Return m_dtStartDate
        End Get
        Set(ByVal Value As Date)
            m_dtStartDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the end date for analysis period
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EndDate() As Date
        Get
            Return m_dtEndDate
        End Get
        Set(ByVal Value As Date)
            m_dtEndDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns an array of the dates of the data files referenced by this detector that hold its occupancy.
    ''' </summary>
    ''' <value></value>
    ''' <returns>An array of dates</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AvailableOccDates() As Date()
        Get
            ' With no referenced files, the ReDim to -1 gives an empty array, never Nothing.
            Dim bDateArray() As Date
            Dim tempArray As ArrayList = New ArrayList(300)
            Dim datafile As clsDataFile

            ' Takes the dates of every referenced file with this detector's ".c30" or ".o30" entry,
            ' in referencing order with duplicates kept.
            For counter As Integer = 0 To Me.m_objDataFiles.Count - 1
                datafile = CType(Me.m_objDataFiles.Item(counter), clsDataFile)
                If datafile.GetFileIndex(CStr(Me.m_intDetectorNumber) & ".c30") > -1 OrElse _
                    datafile.GetFileIndex(CStr(Me.m_intDetectorNumber) & ".o30") > -1 Then
                    tempArray.Add(datafile.DataDate)
                End If
            Next

            ' add the item dates to the array
            ReDim bDateArray(tempArray.Count - 1)

            For counter As Integer = 0 To tempArray.Count - 1
                bDateArray(counter) = CDate(tempArray(counter))
            Next
            Return bDateArray
        End Get
    End Property


    ''' <summary>
    ''' Returns an array of dates for which a traffic data file exists.
    ''' </summary>
    ''' <value></value>
    ''' <returns>An array of dates</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AvailableVolDates() As Date()
        Get
            Dim bDateArray() As Date
            Dim tempArray As ArrayList = New ArrayList(300)
            Dim datafile As clsDataFile

            For counter As Integer = 0 To Me.m_objDataFiles.Count - 1
                datafile = CType(Me.m_objDataFiles.Item(counter), clsDataFile)
                ' Only files whose archive has this detector's ".v30" entry count. A c30 or o30
                ' entry alone is not enough.
                If datafile.GetFileIndex(CStr(Me.m_intDetectorNumber) & ".v30") > -1 Then
                    tempArray.Add(datafile.DataDate)
                End If
            Next

            ' add the item dates to the array
            ReDim bDateArray(tempArray.Count - 1)

            For counter As Integer = 0 To tempArray.Count - 1
                bDateArray(counter) = CDate(tempArray(counter))
            Next
            Return bDateArray
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether to negate the data array to determine directional data
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NegateData() As Boolean
        Get
            Return m_blnNegate
        End Get
        Set(ByVal Value As Boolean)
            m_blnNegate = Value
        End Set
    End Property

#End Region

End Class

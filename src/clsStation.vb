''' <summary>
''' A station reference holds detector objects that are grouped together under one common name and represent something conceptual in the data file outlined below.
''' </summary>
''' <remarks>  This class contains references to objects of type CLSDetector.  These represent the code x-ref file found underneath the data file heading,
''' and, contain all of the data needed to tabulate volumes and occupancy for certain data files. </remarks>
Public Class clsStation


    ''' <summary>
    ''' The values 0 to 8 are what the Direction property holds, with 0 used when the direction is
    ''' unknown or reversible.
    ''' </summary>
    Enum DirectionCode As Short
        ReversibleorUnknown = 0
        North = 1
        NorthEast = 2
        East = 3
        SouthEast = 4
        South = 5
        SouthWest = 6
        West = 7
        NorthWest = 8
    End Enum

#Region "Member Variables"
    Private m_objDetectorArray As ArrayList
    Private m_intStationNumber As Integer
    Private m_strStationDesc As String
    ''' <summary>
    ''' The direction is stored as Short, the same underlying type as DirectionCode.
    ''' </summary>
    Private m_intDirectionCode As Short
    Private m_dtStartDate As Date
    Private m_dtEndDate As Date

#End Region

#Region "Properties"

    Public Property Description() As String
        Get
            Return m_strStationDesc
        End Get
        Set(ByVal Value As String)
            m_strStationDesc = Value
        End Set
    End Property

    Public Property Direction() As Short
        Get
            Return m_intDirectionCode
        End Get
        Set(ByVal Value As Short)
            m_intDirectionCode = Value
        End Set
    End Property

    Public ReadOnly Property StationNumber() As Integer
        Get
            Return m_intStationNumber
        End Get
    End Property


    ''' <summary><para>The StartDate and EndDate, together represent the end points in which Volume and/or Occupancy data will be retrieved.</para>
    ''' <para>Do not retrieve any data until these two properties have been set.</para></summary>
    Public Property StartDate() As Date
        Get
            Return m_dtStartDate
        End Get
        Set(ByVal Value As Date)
            m_dtStartDate = Value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            Return m_dtEndDate
        End Get
        Set(ByVal Value As Date)
            m_dtEndDate = Value
        End Set
    End Property

    ''' <summary>
    ''' StartDate and EndDate must be set first, since they size the array and are passed to every
    ''' detector.
    ''' </summary>
    Public ReadOnly Property VolumeData() As Short()
        Get
            Dim Data() As Short
            Try
                'Instantiate array to return, with the appropriate size
                ReDim Data(clsDetector.DataArraySize(Me.m_dtStartDate, Me.m_dtEndDate, 30))
                ' The sums in ProcessPrimaryVolume start from these zeros.
                Array.Clear(Data, 0, Data.Length) 'Zero volume*30 array to zero

                'Start volume processing switchboard
                ProcessPrimaryVolume(Data)

                Return Data
            Catch Error_Obj As clsCustomException
                Throw Error_Obj
            Catch Error_Obj As clsMissingDataException
                Throw Error_Obj
            End Try
        End Get
    End Property

    Public ReadOnly Property OccupancyData() As Double()
        Get
            'Instantiate array to return, with the appropriate size
            Dim Data(clsDetector.DataArraySize(Me.m_dtStartDate, Me.m_dtEndDate, 30)) As Double
            ' The averaging pass starts from these zeros, so every element holds only the detector
            ' sums.
            Array.Clear(Data, 0, Data.Length)
            Try
                'Start occ processing switchboard
                ProcessOccData(Data)
            Catch Error_Obj As clsCustomException
                Throw Error_Obj
            Catch Error_Obj As clsMissingDataException
                Throw Error_Obj
            End Try
            Return Data
        End Get
    End Property

    Public ReadOnly Property DetectorList() As Integer()
        Get
            Try
                ' An upper bound of Count - 1 gives an empty array for a station with no
                ' detectors.
                Dim temp(m_objDetectorArray.Count - 1) As Integer
                Dim tempdet As clsDetector
                For simpleindex As Integer = 0 To m_objDetectorArray.Count - 1
                    tempdet = CType(m_objDetectorArray.Item(simpleindex), clsDetector)
                    temp(simpleindex) = tempdet.DetectorNumber
                Next

                Return temp
            Catch err As Exception
                Dim defError As New clsCustomException(err.Message)
                defError.DebugMessage = "The intStage variable is not a valid number.  Use values 1,2,3 for this variable."
                defError.CallingFunction = "clsStation.DetectorList"
                Throw defError

            End Try
        End Get

    End Property

    Default Public ReadOnly Property InvalidOccDataPoints(ByVal intStage As Integer) As Integer
        Get
            Dim tempdet As clsDetector
            Dim tempData() As Double
            Dim intQuantityToReturn As Integer = 0, intCount As Integer
            Try
                tempdet = Me.m_objDetectorArray.Item(intStage - 1)
                ' The detector gets the station's range before its occupancy is read, so the
                ' -1 count covers only that range.
                tempdet.StartDate = Me.m_dtStartDate
                tempdet.EndDate = Me.m_dtEndDate
                tempData = tempdet.OccupancyData
                For intCount = 0 To tempData.Length - 1
                    ' Each -1 is one interval with no occupancy data.
                    If tempData(intCount) = -1 Then intQuantityToReturn += 1
                Next
                Return intQuantityToReturn
            Catch MissingData As clsMissingDataException
                Throw MissingData
            Catch DataException As clsCustomException
                Throw DataException
            Catch Err As Exception
                Dim EX As New clsCustomException("Data array mismatch")
                EX.DebugMessage = "There was most likely a mismatch of sizes in data arrays.  Check the size of the station array, and the detector array."
                EX.CallingFunction = "clsStation.InvalidOccDataPoints"
                Throw EX
            End Try

        End Get
    End Property


#End Region

#Region "Public Methods"

#Region "Shared"


    ''' <summary>Builds station array based on data from a text file in the format specified.</summary>
    ''' <param name="strFileName">String holding the path to the text file.</param>
    ''' <returns>ArrayList holding clsStation objects</returns>
    ''' <remarks>Throws CustomException object if the file specified is not in the proper format.  </remarks>
    Public Shared Function BuildStationsFromFile(ByVal strFileName As String) As ArrayList
        'Declare necessary variables
        Dim objStationArray As New ArrayList() 'First create the statio array to be returned to the calling routine
        Dim i As Integer
        Dim objReader As IO.StreamReader
        Dim objFileStream As IO.FileStream = Nothing
        Dim objDetector As clsDetector
        Dim objStation As clsStation

        Dim strParseBuffer As String
        Dim strLineBuffer() As String

        Try
            If strFileName <> String.Empty Then
                'Open the file specified
                objFileStream = New IO.FileStream(strFileName, IO.FileMode.Open)
                objReader = New IO.StreamReader(objFileStream)

                'initialize reading variables
                strParseBuffer = objReader.ReadLine()

                While Not strParseBuffer Is Nothing

                    'Parse the current line from the format [Station Number], [First Det Number], [Second Det Num] . . .
                    strParseBuffer = strParseBuffer.Trim()
                    ' Fields are comma separated. The first is the station number and the rest are
                    ' detector numbers.
                    strLineBuffer = strParseBuffer.Split(",")

                    'Skip blank lines and comment lines, which start with a semicolon
                    If strParseBuffer <> "" AndAlso strLineBuffer(0).Chars(0) <> ";" Then

                        ' The protected constructor starts the station with number -1 and
                        ' direction ReversibleorUnknown, and the number is assigned from the file
                        ' next.
                        objStation = New clsStation()

                        'Begin establishing station properties
                        objStation.m_intStationNumber = CType(strLineBuffer(0).Trim(), Integer)
                        ' Each loaded station number is written to the console as it is parsed.
                        Console.WriteLine(objStation.StationNumber)

                        'begin populating detector references list, with a loop starting at 1, because 0 is the station number.
                        For i = 1 To strLineBuffer.Length - 1
                            ' Fields that are not numeric are skipped without an error, so a
                            ' trailing comma or stray text adds no detector.
                            If IsNumeric(strLineBuffer(i).Trim) Then
                                'Declare a new detector object to enter into station list, and determine if the 'negative flag is set
                                objDetector = New clsDetector(Math.Abs(CType(strLineBuffer(i).Trim(), Integer)))
                                ' A negative number in the file marks a detector whose data is
                                ' subtracted, so "-12" creates detector 12 with NegateData set.
                                If CType(strLineBuffer(i).Trim(), Integer) < 0 Then
                                    objDetector.NegateData = True
                                End If
                                objStation.m_objDetectorArray.Add(objDetector)
                            End If

                        Next

                        'When building the object is complete, add it to the list to be returned
                        objStationArray.Add(objStation)


                    End If

                    strParseBuffer = objReader.ReadLine()
                End While

                ' Both the stream and the reader are closed before the station list is returned.
                objFileStream.Close()
                objReader.Close()
            End If

            Return objStationArray
        Catch DefError As clsCustomException
            Throw DefError
        Catch ioerr As IO.FileNotFoundException
            ' A missing file is reported as a clsCustomException, so callers only need to catch
            ' that one type.
            Dim NewError As New clsCustomException(ioerr.Message)
            NewError.DebugMessage = "Could not load the station definition file specified.  File not found."
            NewError.CallingFunction = "clsStation.BuildStationsFromFile"
            Throw NewError
        Catch err As Exception
            Dim NewError As New clsCustomException(err.Message)
            NewError.DebugMessage = "Could not interpret the station definition file given.  Check for proper formatting."
            NewError.CallingFunction = "clsStation.BuildStationsFromFile"
            Throw NewError
        Finally
            ' A file that fails to parse is closed too.
            If Not objFileStream Is Nothing Then objFileStream.Close()
        End Try

    End Function

#End Region

    ''' <summary>Adds a detector reference to the object</summary>
    ''' <param name="objDetector">Detector Object reference to be added</param>
    ''' <remarks>Used to add detectors that do not exist in the collection to the object's detector list</remarks>
    Public Sub AddDetector(ByVal objDetector As clsDetector)
        m_objDetectorArray.Add(objDetector)
    End Sub

    ''' <summary>Removes a detector reference from the object's detector collection</summary>
    ''' <param name="intDetectorNum">Identification number of the detector being removed.</param>
    Public Sub RemoveDetector(ByVal intDetectorNum As Integer)
        Dim objTempDetector As clsDetector

        'Loop through the array backwards to get all instances of the detector.
        For i As Integer = m_objDetectorArray.Count - 1 To 0 Step -1
            objTempDetector = m_objDetectorArray(i)
            If objTempDetector.DetectorNumber = intDetectorNum Then
                m_objDetectorArray.Remove(objTempDetector)
            End If
        Next

    End Sub

    ''' <summary>Public constructor that instatiates the object for use </summary>
    Public Sub New(ByVal StationNumber As Integer, ByVal Desc As String)
        m_strStationDesc = Desc
        m_intStationNumber = StationNumber
        ' The station starts with no detectors, and the list grows past the initial capacity of 10
        ' as needed.
        m_objDetectorArray = New ArrayList(10)
    End Sub

    Protected Sub New()
        m_intDirectionCode = DirectionCode.ReversibleorUnknown
        ' -1 marks a station whose number has not been assigned yet.
        m_intStationNumber = -1
        m_objDetectorArray = New ArrayList(10)
    End Sub

    ''' <summary>
    ''' This is an overload, not an override. Object.Equals and ArrayList.Contains or Remove on
    ''' stations still compare references. Two stations match here when their number and direction
    ''' are equal, whatever their description or detectors. A Nothing argument throws.
    ''' </summary>
    Public Function Equals(ByVal objCompareTo As clsStation) As Boolean
        Return (objCompareTo.m_intStationNumber = Me.m_intStationNumber And objCompareTo.m_intDirectionCode = Me.m_intDirectionCode)
    End Function


    ''' <summary>This method examines all of the detectors in the current station, and creates a master list of dates across all detectors.</summary>
    ''' <returns>Returns an array of dates from the master list, which represents the total extent of occupancy data on different days.</returns>
    ''' <remarks>Throws clsCustomException </remarks>
    Public Function GetAvailableOccDates() As Date()
        Dim AvailableDates As New ArrayList(200)
        Try
            ' One list per detector. With no detectors this is an empty array, and the
            ' intersection is skipped.
            Dim sublists(m_objDetectorArray.Count - 1) As ArrayList
            For i As Integer = 0 To m_objDetectorArray.Count - 1
                Dim det As clsDetector
                det = CType(m_objDetectorArray.Item(i), clsDetector)
                sublists(i) = New ArrayList(200)
                sublists(i).AddRange(det.AvailableOccDates)
            Next
            ' With no detectors there is nothing to intersect. FindIntersection reads objLists(0),
            ' so it is only called when at least one list exists, and the result is an empty
            ' array.
            If sublists.Length > 0 Then AvailableDates.AddRange(FindIntersection(sublists))
            ' An upper bound of Count - 1 gives an empty array when no date is shared by all
            ' detectors.
            Dim ReturnArray(AvailableDates.Count - 1) As Date

            For intCount As Integer = 0 To AvailableDates.Count - 1
                ReturnArray(intCount) = AvailableDates(intCount)
            Next
            Return ReturnArray
        Catch MyError As clsCustomException
            Throw MyError
        Catch NewError As Exception
            Dim NewErr As New clsCustomException("An unknown error has occured.")
            NewErr.CallingFunction = "clsStation.GetAvailableOccDates"
            NewErr.DebugMessage = "There is most likely an error with array bounds."
            Throw NewErr
        End Try

    End Function


    ''' <summary>This method examines all of the detectors in the current station, and creates a master list of dates across all detectors.</summary>
    ''' <returns>Returns an array of dates from the Union List, which represents the total extent of volume data on different days.</returns>
    ''' <remarks>Throws clsCustomException object if an unknown error occurs.</remarks>
    Public Function GetAvailableVolDates() As Date()
        Dim AvailableDates As New ArrayList(200)
        Try
            Dim sublists(m_objDetectorArray.Count - 1) As ArrayList
            For i As Integer = 0 To m_objDetectorArray.Count - 1
                Dim det As clsDetector
                det = CType(m_objDetectorArray.Item(i), clsDetector)
                sublists(i) = New ArrayList(200)
                sublists(i).AddRange(det.AvailableVolDates)
            Next
            If sublists.Length > 0 Then AvailableDates.AddRange(FindIntersection(sublists))
            Dim ReturnArray(AvailableDates.Count - 1) As Date
            For intCount As Integer = 0 To AvailableDates.Count - 1
                ReturnArray(intCount) = AvailableDates(intCount)
            Next
            Return ReturnArray
        Catch MyError As clsCustomException
            Throw MyError
        Catch NewError As Exception
            Dim NewErr As New clsCustomException("An unknown error has occured.")
            NewErr.CallingFunction = "clsStation.GetAvailableVolDates"
            NewErr.DebugMessage = "There is most likely an error with array bounds."
            Throw NewErr
        End Try
    End Function

    ''' <summary>Grants access of the Data File object passed to the detector objects in the collection.</summary>
    ''' <remarks>Throws clsMissingDataException object if objDatafile is null</remarks>
    Public Sub ReferenceDataFile(ByVal objDataFile As clsDataFile)

        'Test to ensure data file is not null
        If objDataFile Is Nothing Then
            ' Detectors are never given a Nothing reference. The call fails here before any
            ' detector is changed.
            Dim MyError As New clsMissingDataException("The data file being referenced is a null reference.")
            MyError.CallingFunction = "clsStation.ReferenceDataFile"
            MyError.DebugMessage = "You are trying to reference a datafile object with value 'Nothing'"
            Throw MyError
        End If

        For intCount As Integer = 0 To m_objDetectorArray.Count - 1
            Dim objDetector As clsDetector = m_objDetectorArray(intCount)
            ' Every detector in the station receives the same data file reference.
            objDetector.ReferenceDataFile(objDataFile)
        Next
    End Sub

    ''' <summary>Removes a data file from consideration when generating volume and occupancy requests.</summary>
    ''' <param name="objDataFile">DataFile object to be removed.</param>
    Public Sub RemoveDataFile(ByVal objDataFile As clsDataFile)
        For intCount As Integer = 0 To m_objDetectorArray.Count - 1
            Dim objDetector As clsDetector = m_objDetectorArray(intCount)
            ' The file is removed from each detector in turn, so none of them reads it afterward.
            objDetector.RemoveDataFile(objDataFile)
        Next
    End Sub

#End Region

#Region "Private methods"

    ''' <summary>ProcessPrimaryVolume will process primary volume data for each detector in this station</summary>
    ''' <param name="Data">Reference to the array that will hold the returned volume data.</param>
    ''' <remarks>Throws clsCustomException object if data arrays are mismatched incorrectly or if an unknown error occurs. </remarks>
    Private Sub ProcessPrimaryVolume(ByRef Data() As Short)
        Dim tempdet As clsDetector
        Dim negate As Boolean
        Dim Data2() As Short
        Try
            For intSimpleIndex As Integer = 0 To m_objDetectorArray.Count - 1

                tempdet = m_objDetectorArray.Item(intSimpleIndex)
                ' The station's range is copied into each detector before its data is read, so
                ' every detector array covers the same dates as Data.
                tempdet.StartDate = Me.m_dtStartDate
                tempdet.EndDate = Me.m_dtEndDate
                negate = tempdet.NegateData
                Data2 = tempdet.VolumeData
                ' Data2 is indexed against Data, so a detector array longer than the station array
                ' runs past its end.
                For i As Integer = 0 To Data2.Length - 1

                    ' A value of -1 marks a missing interval. Once any detector reports -1 at an
                    ' index, that index stays -1, because the ElseIf stops later detectors adding
                    ' to it. Detectors flagged NegateData are subtracted rather than added. For
                    ' example, 12 plus a negated 4 gives 8.
                    If Data2(i) = -1 Then
                        Data(i) = -1
                    ElseIf Data(i) <> -1 Then
                        If negate Then Data(i) -= Data2(i) Else Data(i) += Data2(i)
                    End If
                    'End testing i for volume of -1
                Next
            Next intSimpleIndex
        Catch MissingData As clsMissingDataException
            Throw MissingData
        Catch DataException As clsCustomException
            Throw DataException
        Catch Err As Exception
            Dim EX As New clsCustomException("Data array mismatch")
            EX.DebugMessage = "There was most likely a mismatch of sizes in data arrays.  Check the size of the station array, and the detector array."
            EX.CallingFunction = "clsStation.ProcessPrimaryVolume"
            Throw EX
        End Try

    End Sub


    ''' <summary>ProcessBackupVolume will process volume for each backup detector in the station based on which level of detector (2nd, 3rd, also known as DetLevel) is passed</summary>
    ''' <param name="Data">Reference to array that will hold the return Data</param>
    ''' <param name="DetLevel">An integer value of 2 or 3 indicating the detector level to be referenced and processed</param>
    ''' <remarks>Throws clsCustomException object if data arrays are mismatched incorrectly or if an unknown error occurs.</remarks>
    Private Sub ProcessBackupVolume(ByRef Data() As Short, ByVal DetLevel As Integer)
        Dim tempdet As clsDetector
        Dim negate As Boolean
        Dim Data2() As Short
        Dim intSimpleIndex As Integer
        Dim PMError As New ArrayList
        Try
            'Sweep Data for -1 values and determine nature of the -1 error: no data at all or no data for just those intervals
            For intSimpleIndex = 0 To Data.Length - 1
                If Data(intSimpleIndex) = -1 Then
                    PMError.Add(intSimpleIndex)
                End If
            Next

            'Determine if the -1's indicate that no data exists on this day in Primary volume matrix.  If not, try backup methods.
            'Begin loop through backup detectors for DetLevel
            For intSimpleIndex = 0 To m_objDetectorArray.Item(DetLevel - 1).Count - 1
                tempdet = Me.m_objDetectorArray.Item(DetLevel - 1)(intSimpleIndex)
                tempdet.StartDate = Me.m_dtStartDate
                tempdet.EndDate = Me.m_dtEndDate
                negate = tempdet.NegateData
                Data2 = tempdet.VolumeData
                For i As Integer = 0 To PMError.Count - 1
                    ' A backup value is added, or subtracted when negated, only where that backup
                    ' detector has data at the recorded index.
                    If Data2(PMError.Item(i)) <> -1 Then
                        If negate Then
                            Data(PMError.Item(i)) -= Data2(PMError.Item(i))
                        Else
                            Data(PMError.Item(i)) += Data2(PMError.Item(i))
                        End If
                    Else
                        Data(PMError.Item(i)) = -1
                        PMError.Remove(CInt(PMError.Item(i)))
                    End If
                Next

                'For each detector that has a valid volume at the point where there was an error in the primary query, add the appropriate volume to that point is the returned data.
            Next
        Catch MissingData As clsMissingDataException
            Throw MissingData
        Catch DataException As clsCustomException
            Throw DataException
        Catch Err As Exception
            Dim EX As New clsCustomException("Data array mismatch")
            EX.DebugMessage = "There was most likely a mismatch of sizes in data arrays.  Check the size of the station array, and the detector array.  It is also possible that an invalid detector level was specified. (1,2,3)"
            EX.CallingFunction = "clsStation.ProcessBackupVolume"
            Throw EX
        End Try
    End Sub


    ''' <summary>ProcessOccData will take the occupancy data from each detector in this station and add them together before averaging.  Values of -1 in a detector's data are skipped.</summary>
    ''' <param name="dblOccupancyData">Reference to the array that will hold the returned occupancy data.</param>
    ''' <remarks>Throws clsCustomException object if data arrays are mismatched incorrectly or if an unknown error occurs. </remarks>
    Private Sub ProcessOccData(ByRef dblOccupancyData As Double())
        Dim tempdet As clsDetector
        Dim negate As Boolean, tempdata() As Double
        'Iterate through detectors and process to occ data table.
        'Add each occupancy together
        Try
            For intSimpleIndex As Integer = 0 To m_objDetectorArray.Count - 1
                tempdet = m_objDetectorArray.Item(intSimpleIndex)
                negate = tempdet.NegateData
                ' Each detector gets the station's dates first, so its occupancy array lines up
                ' with dblOccupancyData.
                tempdet.StartDate = Me.m_dtStartDate
                tempdet.EndDate = Me.m_dtEndDate
                tempdata = tempdet.OccupancyData()
                For i As Integer = 0 To tempdata.Length - 1
                    ' Missing (-1) occupancy values are skipped, but the average below still
                    ' divides by the full detector count, so a missing value acts like a zero. For
                    ' example, 20, 30 and -1 give (20 + 30) / 3 = 16.67.
                    If tempdata(i) <> -1 Then
                        If negate Then
                            dblOccupancyData(i) -= tempdata(i)
                        Else
                            dblOccupancyData(i) += tempdata(i)
                        End If
                    End If
                Next i
            Next intSimpleIndex

            'Average occupancy data
            For intSimpleIndex As Integer = 0 To dblOccupancyData.Length - 1
                ' This is Double division, so a station with no detectors yields 0 / 0 = NaN in
                ' every element instead of raising an error.
                dblOccupancyData(intSimpleIndex) = dblOccupancyData(intSimpleIndex) / m_objDetectorArray.Count
            Next
        Catch MissingData As clsMissingDataException
            Throw MissingData
        Catch DataException As clsCustomException
            Throw DataException
        Catch Err As Exception
            Dim EX As New clsCustomException("Data array mismatch")
            EX.DebugMessage = "There was most likely a mismatch of sizes in data arrays.  Check the size of the station array, and the detector array."
            EX.CallingFunction = "clsStation.ProcessOccData"
            Throw EX
        End Try
    End Sub

    ''' <summary>Takes a list of arrays, finds all date objects that exist in all available arrays.</summary>
    ''' <param name="objLists">Array of ArrayList objects representing a list of available days for each detector.</param>
    ''' <returns>An ArrayList element holding all of the dates that are found in all of the arraylists</returns>
    Private Function FindIntersection(ByVal objLists() As ArrayList) As ArrayList

        Dim objAvailableDays As New ArrayList(200)
        Dim blnFlag As Boolean
        Dim dtTest As Date

        blnFlag = True


        ' The first detector's dates drive the intersection. The result keeps their order, and a
        ' date repeated in that list is repeated in the result.
        For i As Integer = 0 To objLists(0).Count - 1
            blnFlag = True

            'Record value of test day
            dtTest = CType(objLists(0).Item(i), Date)

            'Test to see if the value exists in all arrays.  If yes, add the day to the list.  If no, skip it
            'and iterate to next value in objLists(0).
            For j As Integer = 1 To objLists.Length - 1
                ' A list that is Nothing counts as not containing the date. Contains compares
                ' whole Date values, so the time of day must also match.
                If objLists(j) Is Nothing OrElse objLists(j).Contains(dtTest) = False Then
                    blnFlag = False
                    Exit For
                End If
            Next
            If blnFlag = True Then
                objAvailableDays.Add(dtTest)
            End If

        Next

        Return objAvailableDays

    End Function
#End Region


End Class

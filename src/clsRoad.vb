Imports System.IO
Imports System.Convert

''' <summary>
''' A road groups the clsStation objects assigned to it and carries one analysis date range.
''' VolumeData and OccupancyData return one entry per station, in the order the stations were added.
''' A road with no stations returns empty lists.
''' </summary>
Public Class clsRoad

#Region " Imports and Global Declarations "

    ''' <summary>
    ''' Declares the name of the road.
    ''' </summary>
    ''' <remarks>This should be a public shared const so that the indexing variable can be used as an array index
    ''' somewhere.</remarks>
    Private m_strRoadName As String
    ''' <summary>
    ''' Holds a list of related clsStation objects related to this road.
    ''' </summary>
    ''' <remarks>Might be able to change this arraylist to be an array as long as there are no size issues.
    ''' This would present a considerable improvement in speed.</remarks>
    Private m_objStations As ArrayList = New ArrayList()
    ''' <summary>
    ''' Holds the NW(1)SE(2)NE(3)SW(4) direction this road faces.  This information should be passed to 
    ''' clsStation objects that are related to this road.
    ''' </summary>
    ''' <remarks>Default should be set in the "sharable const"</remarks>
    Private m_intDirectionCode As Integer = 0
    ''' <summary>
    ''' Holds a string that describes the road.  This is used in display and report generation.
    ''' </summary>
    ''' <remarks>When referring to the road in a report, it should be refered to by the sharable const, or
    ''' from the directional enumeration in here.</remarks>
    Private m_strDescription As String = "none"

    ''' <summary>
    ''' VolumeData and OccupancyData copy this range onto every station before reading, so set it first.
    ''' </summary>
    Private m_dtStartDate As Date
    Private m_dtEndDate As Date

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets a string that identifies the name of the road.
    ''' </summary>
    ''' <remarks>Make sure this name is the same as the name used in reports.</remarks>
    Public Property RoadName() As String
        Get
            Return m_strRoadName
        End Get
        Set(ByVal Value As String)
            m_strRoadName = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the direction the road faces.
    ''' </summary>
    ''' <remarks>Count on the GUI or user to set this</remarks>
    Public Property Direction() As Integer
        Get
            Return m_intDirectionCode
        End Get
        Set(ByVal Value As Integer)
            m_intDirectionCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the description of the Road.  (Not used in calculations, but only descriptive.)
    ''' </summary>
    ''' <remarks>
    ''' The console is expected to have a NW(1)SE(2)NE(3)SW(4) selector, and these selector value, if used,
    ''' must be translated to numeric values for insertion into this property.
    ''' </remarks>
    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets a volume data array for this road from the traffic file.
    ''' </summary>
    ''' <remarks>A single analysis only contains data from one traffic file, and that file must correspond to the date
    ''' that volume data is requested for.</remarks>
    Public ReadOnly Property VolumeData() As ArrayList
        Get

            'Get all the volume data values from all stations in the ArrayList
            Dim tempCumulative As ArrayList = New ArrayList(10)

            Try
                For Each station As clsStation In m_objStations
                    ' Writing the range onto each station means all stations of the road are read
                    ' over the same days. Any range a station held before is overwritten.
                    station.StartDate = Me.m_dtStartDate
                    station.EndDate = Me.m_dtEndDate

                    ' Each element is the whole array the station returns, not a single reading,
                    ' so the result is a list of per-station arrays.
                    tempCumulative.Add(station.VolumeData)
                Next

                Return tempCumulative

            Catch ce As clsCustomException 'Pass to boundary handler
                Throw ce

            Catch mde As clsMissingDataException 'Pass to boundary handler
                Throw mde


            Catch ex As Exception
                ' Any other failure becomes a generic error and its own message is dropped. Only
                ' clsCustomException and clsMissingDataException reach the caller unchanged.
                Dim ce As New clsCustomException("An unknown error has occured.")
                ce.CallingFunction = "clsRoad.VolumeData"
                Throw ce
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Returns an occupancy data from the traffic file.
    ''' </summary>
    ''' <remarks>Correct use of this function insures that the occupancy data returned is from
    ''' the least occupied lane, and must not consider dates in which there is no corresponding traffic file.
    ''' It is not expected that this property be used when a traffic data file is missing.</remarks>
    Public ReadOnly Property OccupancyData() As ArrayList
        Get
            'Declare a temporary arraylist
            Dim OccArray As ArrayList = New ArrayList(10)
            Dim lowestOccupancyDetIndex As Integer
            Dim tempOcc As Integer
            Dim lowestOccupancy As Integer
            Dim stationCounter As Integer
            Dim detCounter As Integer
            Dim station As clsStation

            Try
                'Declaring for loop counter
                For stationCounter = 0 To m_objStations.Count - 1
                    'Grab the station
                    station = CType(m_objStations(stationCounter), clsStation)
                    ' As in VolumeData, the road's range is written onto the station first.
                    station.StartDate = Me.m_dtStartDate
                    station.EndDate = Me.m_dtEndDate

                    'Init the lowest occupancy for this station so trapping works
                    lowestOccupancy = 9999

                    'Find best occupancy at this station
                    'One invalid occupancy count for each detector at this station
                    For detCounter = 1 To station.DetectorList.Length
                        tempOcc = station(detCounter)
                        If tempOcc < lowestOccupancy Then
                            lowestOccupancy = tempOcc
                            lowestOccupancyDetIndex = detCounter
                        End If
                    Next

                    'Get the occupancy data from the station and add it to the arraylist
                    OccArray.Add(station.OccupancyData)

                Next

                Return OccArray

            Catch ce As clsCustomException 'Pass to boundary handler
                Throw ce

            Catch mde As clsMissingDataException 'Pass to boundary handler
                Throw mde

            Catch ex As Exception
                Dim ce As New clsCustomException("An unknown error has occured.")
                ce.CallingFunction = "clsRoad.OccupancyData"
                Throw ce
            End Try
        End Get
    End Property
    ''' <summary>
    ''' This returns an array of dates for which a occupancy data exists in the referenced data file for each
    ''' station.
    ''' </summary>
    Public ReadOnly Property AvailableOccDates() As ArrayList
        Get
            ' Merges the dates of all stations. A station reporting no dates adds nothing, and a
            ' road with no stations returns an empty list.
            Dim dates As New ArrayList
            Dim datesFrom30 As Date()
            Dim dateobj As Date
            Dim d As Integer

            'Get an available occupancy dates array from each station, sort out the unique values, add 
            'the unique values to the arraylist

            For Each station As clsStation In Me.m_objStations
                datesFrom30 = station.GetAvailableOccDates()
                For d = 0 To datesFrom30.Length - 1
                    dateobj = datesFrom30(d)
                    ' Contains uses Date equality, which compares the full value, so the same day
                    ' at two different times of day is kept twice. Other duplicates are dropped
                    ' and first-seen order is kept. The check is linear, so the cost grows with
                    ' the square of the number of dates.
                    If Not dates.Contains(dateobj) Then
                        dates.Add(dateobj)
                    End If
                Next
            Next

            Return dates

        End Get
    End Property
    ''' <summary>
    ''' Gets an array of dates for which there is at least one volume datapoint in the input data files.
    ''' </summary>
    Public ReadOnly Property AvailableVolDates() As ArrayList
        Get
            Dim dates As New ArrayList
            Dim datesFrom30 As Date()
            Dim dateobj As Date
            Dim d As Integer

            'Get an available volume dates array from each station, sort out the unique values and add 
            'the unique values to the arraylist

            For Each station As clsStation In Me.m_objStations
                ' Same merge rule as AvailableOccDates, applied to each station's volume dates.
                datesFrom30 = station.GetAvailableVolDates()
                For d = 0 To datesFrom30.Length - 1
                    dateobj = datesFrom30(d)
                    If Not dates.Contains(dateobj) Then
                        dates.Add(dateobj)
                    End If
                Next
            Next

            Return dates
        End Get
    End Property
    ''' <summary>
    ''' Returns a list of station numbers assigned to this road.
    ''' </summary>
    Public ReadOnly Property StationList() As ArrayList
        Get
            Dim lista As New ArrayList

            For Each station As clsStation In m_objStations
                ' A number appears twice if the same station was added twice through
                ' AddStationListToRoad.
                lista.Add(station.StationNumber)
            Next

            Return lista
        End Get
    End Property
    ''' <summary>
    ''' Gets/Sets the user selected start date for analysis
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
    ''' Gets/Sets the end date for analysis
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

#End Region

#Region " Shared Functions "

    ''' <summary>
    ''' Builds an ArrayList of RoadSection objects, otherwise throws an exception.
    ''' </summary>
    ''' <param name="strFileName">The name of the roads file to import.</param>
    ''' <returns>A populated ArrayList containing clsRoad objects corresponding to roads declared in the file.</returns>
    ''' <remarks>This function accesses the file to get the road information.</remarks>
    Public Shared Function BuildRoadsFromFile( _
        ByVal strFileName As String, _
        ByVal strStationFileName As String) As ArrayList

        ' Road file format, one road per line: name,station,station,...[,END]. Fields after the
        ' name that are neither numeric nor END are skipped, and so are numbers that match no
        ' remaining station. If either file name is empty, nothing is opened and an empty list is
        ' returned.
        Dim strm As FileStream = Nothing
        Try

            'Declare an ArrayList that contains RoadSection objects to be returned
            Dim objReturn As ArrayList = New ArrayList(50)

            'Declare an ArrayList that contains already built station objects.
            Dim objStations As ArrayList = New ArrayList(1000)

            'Declare a new streamreader object to read the file
            Dim io As StreamReader

            'Declare a string array for the line of data
            Dim strRecord() As String
            'Declare a index variable used to project the columns in the supplied delimited string.
            Dim Index As Integer
            'Declare a clsRoad object
            Dim objRoad As clsRoad

            'Declare a string variable for the current line read
            Dim line As String

            If Not strFileName = String.Empty _
                    AndAlso Not strStationFileName = String.Empty Then

                'Get the list of defined stations from the other file
                'Passing it strStationFileName creatively creates all the stations in that file.
                objStations = clsStation.BuildStationsFromFile(strStationFileName)

                'Open the file
                strm = New FileStream(strFileName, FileMode.Open)

                'Create a streamreader object
                io = New StreamReader(strm)

                line = io.ReadLine

                ' Blank lines are skipped, as are comment lines.
                While Not line Is Nothing

                    'Trim all extra beginning and trailing spaces
                    line = line.Trim

                    'Split the line by commas
                    strRecord = line.Split(","c)

                    'Check if the line is blank or the road is commented out.
                    If line <> "" AndAlso Not strRecord(0).Chars(0) = ";" Then
                        'Road isn't commented out

                        'Create a new road object
                        objRoad = New clsRoad

                        ' The name is the first field, trimmed. Names are not checked for
                        ' duplicates, so two lines with one name give two roads.
                        objRoad.m_strRoadName = strRecord(0).Trim

                        ' Starts at 1 to skip the name field.
                        For Index = 1 To strRecord.Length - 1

                            'Check if the end of the list has been reached (for station files missing the "end" keyword
                            If strRecord(Index).Trim.ToUpper = "END" Then
                                Exit For
                            ElseIf IsNumeric(strRecord(Index).Trim) Then

                                For Each objStation As clsStation In objStations
                                    ' The road was created just above and never given a direction,
                                    ' so its code is still 0 here. A station is taken only if its
                                    ' Direction is 0 and its number equals the field.
                                    If objStation.Direction = objRoad.m_intDirectionCode AndAlso _
                                            objStation.StationNumber = CInt(strRecord(Index).Trim) Then

                                        ' Moving the station out of the pool gives each station
                                        ' object to at most one road, so a later road listing the
                                        ' same number finds nothing. Exit For is required because
                                        ' removing from an ArrayList during For Each invalidates
                                        ' the enumerator, and the next step would throw.
                                        objRoad.m_objStations.Add(objStation)
                                        objStations.Remove(objStation)
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                        ' A road is added even when none of its station numbers matched.
                        objReturn.Add(objRoad)
                    End If
                    'Read the next line 
                    line = io.ReadLine
                End While
                'close the streamreader and the filestream object
                io.Close()
                strm.Close()
            End If

            'Return the arrylist if the end of the stream is never found.
            Return objReturn

        Catch ce As clsCustomException 'Pass to boundary handler
            Throw ce
        Catch fn As FileNotFoundException
            ' The file-not-found text is kept as the user message. It may refer to either file
            ' name.
            Dim ce As New clsCustomException(fn.Message)
            ce.DebugMessage = "Could not load the station definition file specified." & _
                "  File not found."

            ce.CallingFunction = "clsStation.BuildStationsFromFile"

            Throw ce
        Catch ex As Exception
            ' Everything else becomes one clsCustomException carrying the original message. This
            ' includes a bad number in CInt.
            Dim ce As New clsCustomException(ex.Message)
            ce.DebugMessage = "Could not interpret the station " & _
                "definition file given.  Check for proper formatting."

            ce.CallingFunction = "clsStation.BuildStationsFromFile"

            Throw ce
        Finally
            ' The road file is closed on failure too.
            If Not strm Is Nothing Then strm.Close()
        End Try

    End Function

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Constructor that instantiates the road with a name.
    ''' </summary>
    ''' <param name="Name">Road name as a string</param>
    Public Sub New(ByVal Name As String)
        m_strRoadName = Name
    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Adds a station list to the Road.
    ''' </summary>
    Public Sub AddStationListToRoad(ByVal objStationlist As ArrayList)
        ' Nothing is ignored. Items are appended as given, without type or duplicate checks.
        ' Anything that is not a clsStation makes the later For Each loops fail.
        If Not objStationlist Is Nothing Then
            m_objStations.AddRange(objStationlist)
        End If

    End Sub

    ''' <summary>
    ''' Set the object reference to a station object with a data file given.
    ''' </summary>
    ''' <param name="objDatafile">An association of data to a road section at a date is built by referncing
    ''' the data file with the road,  start date and end date at a station on the road, and building an array
    ''' of data, corresponding to analysis, between the dates given.  After analysis is finished, the association
    ''' is removed between the road and the data file.</param>
    Public Sub ReferenceDataFile(ByVal objDatafile As clsDataFile)
        ' Each station decides for itself whether to keep the file. The road keeps no reference of
        ' its own.
        For Each objStation As clsStation In m_objStations
            objStation.ReferenceDataFile(objDatafile)
        Next
    End Sub

    ''' <summary>
    ''' Removes the reference to the given data file from each station on this road.
    ''' </summary>
    ''' <param name="objDataFile">An association of data to a road section at a date is built by referncing
    ''' the data file with the road,  start date and end date at a station on the road, and building an array
    ''' of data, corresponding to analysis, between the dates given.  After analysis is finished, the association
    ''' is removed between the road and the data file.</param>
    Public Sub RemoveDataFile(ByVal objDataFile As clsDataFile)
        ' Every station is passed the file, including stations that never took it.
        For Each objStation As clsStation In m_objStations
            objStation.RemoveDataFile(objDataFile)
        Next
    End Sub

#End Region

End Class

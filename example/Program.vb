''' <summary>
''' Example caller and boundary handler. Arguments: road file, station file, start and end
''' date-time, then one or more .traffic files, given by bare name from the folder that holds them.
''' </summary>
Module Program

    ''' <summary>
    ''' Opens every traffic file before any road is built, so a bad archive stops the run early. It
    ''' then attaches each file to every road, sets the range and prints station lists, dates and
    ''' per-station data. It returns 0 on success and 1 after reporting either of the two caught
    ''' exception types; any other exception is not caught here.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        Try
            Dim files As New ArrayList
            ' The first four arguments are the road file, the station file and the two dates, so
            ' each remaining argument is opened as a traffic file.
            For Each name As String In args.Skip(4)
                Dim file As New clsDataFile(name)
                Console.WriteLine(name & ": " & file.DataDate.ToString("yyyy-MM-dd") & _
                    ", detectors " & Joined(file.AvailableDetectors))
                files.Add(file)
            Next

            For Each road As clsRoad In clsRoad.BuildRoadsFromFile(args(0), args(1))
                For Each file As clsDataFile In files
                    road.ReferenceDataFile(file)
                Next
                ' CDate parses the argument text using the current culture.
                road.StartDate = CDate(args(2))
                road.EndDate = CDate(args(3))
                Console.WriteLine("Road " & road.RoadName & ", stations " & Joined(road.StationList))
                Console.WriteLine("  volume dates: " & Joined(road.AvailableVolDates))
                Console.WriteLine("  occupancy dates: " & Joined(road.AvailableOccDates))
                Dim volumes As ArrayList = road.VolumeData
                Dim occupancies As ArrayList = road.OccupancyData
                ' volumes(i), occupancies(i) and StationList(i) are paired by position, so all
                ' three follow the same station order.
                For i As Integer = 0 To volumes.Count - 1
                    Console.WriteLine("  station " & road.StationList(i) & " volume: " & Joined(volumes(i)))
                    Console.WriteLine("  station " & road.StationList(i) & " occupancy: " & Joined(occupancies(i)))
                Next
            Next
            Return 0
        Catch e As clsCustomException
            Report(e.Message, e.DebugMessage, e.CallingFunction)
        Catch e As clsMissingDataException
            Report(e.Message, e.DebugMessage, e.CallingFunction)
        End Try
        Return 1
    End Function

    ''' <summary>
    ''' Each Date prints as yyyy-MM-dd, and anything else goes through CStr. A Short() volume array
    ''' therefore prints as, for example, "5 6 -1 8".
    ''' </summary>
    Private Function Joined(ByVal items As IEnumerable) As String
        Return String.Join(" ", items.Cast(Of Object).Select(Function(item) _
            If(TypeOf item Is Date, CDate(item).ToString("yyyy-MM-dd"), CStr(item))))
    End Function

    ''' <summary>
    ''' Writes the three parts to standard error, leaving standard output with the data alone.
    ''' </summary>
    Private Sub Report(ByVal message As String, ByVal debugMessage As String, ByVal callingFunction As String)
        Console.Error.WriteLine("Error: " & message)
        Console.Error.WriteLine("  " & debugMessage)
        Console.Error.WriteLine("  in " & callingFunction)
    End Sub

End Module

''' <summary>
''' Checks clsStation, loaded from "number,detectors" lines. Comment lines and blank lines are
''' skipped, spaces are allowed, a negated detector is listed by its plain number, and a trailing
''' "x" is dropped. A non-numeric station number or a missing file raises clsCustomException. After
''' adding detector 12 twice, one RemoveDetector(12) leaves only 14. Volume sums the detectors and
''' subtracts negated ones: 5+1=6, while a -1 sample stays -1. Occupancy adds the detectors' values
''' and divides by their count, with invalid values as 0: (5+0)/2=2.5. The indexer counts one
''' detector's invalid occupancy samples by 1-based position, so detector 2 (14) has two values of
''' 5000, and position 3 throws "Data array mismatch". Available dates are those every detector
''' shares, so the next day, which lacks 14.v30, gives occupancy only. ReferenceDataFile refuses
''' Nothing.
''' </summary>
Public Class StationTests

    Private Function StationsFromFile(ByVal ParamArray lines() As String) As ArrayList
        Return clsStation.BuildStationsFromFile(WriteText("stations.txt", lines))
    End Function

    Private Function StationWithDay(ByVal line As String) As clsStation
        Dim station As clsStation = CType(StationsFromFile(line)(0), clsStation)
        station.ReferenceDataFile(WriteDay())
        station.StartDate = Six
        station.EndDate = TwoPastSix
        Return station
    End Function

    <Fact>
    Public Sub LoadsStationsSkippingCommentsWithSubtractedDetectorsByNumber()
        Dim stations As ArrayList = StationsFromFile("; station, detectors", "1,12,14", "", "7, 12, -14, x")
        Assert.Equal(2, stations.Count)
        Assert.Equal(1, stations(0).StationNumber)
        Assert.Equal(7, stations(1).StationNumber)
        Assert.Equal(New Integer() {12, 14}, stations(1).DetectorList)
    End Sub

    <Fact>
    Public Sub MissingOrMalformedStationFileIsReported()
        File.Delete("nostations.txt")
        Dim missing = Assert.Throws(Of clsCustomException)(Function() clsStation.BuildStationsFromFile("nostations.txt"))
        Assert.Contains("File not found", missing.DebugMessage)
        Dim malformed = Assert.Throws(Of clsCustomException)(Function() StationsFromFile("1,12", "two,14"))
        Assert.Contains("proper formatting", malformed.DebugMessage)
        Assert.Equal("clsStation.BuildStationsFromFile", malformed.CallingFunction)
    End Sub

    <Fact>
    Public Sub EditsAndListsDetectors()
        Dim station As New clsStation(5, "north ramp")
        station.AddDetector(New clsDetector(12))
        station.AddDetector(New clsDetector(14))
        station.AddDetector(New clsDetector(12))
        station.RemoveDetector(12)
        Assert.Equal(New Integer() {14}, station.DetectorList)
    End Sub

    <Fact>
    Public Sub SumsVolumeSubtractingNegatedDetectorsAndKeepsMinusOne()
        Assert.Equal(New Short() {6, 8, -1, 12}, StationWithDay("1,12,14").VolumeData)
        Assert.Equal(New Short() {4, 4, -1, 4}, StationWithDay("7,12,-14").VolumeData)
    End Sub

    <Fact>
    Public Sub AveragesOccupancyOverAllDetectors()
        Assert.Equal(New Double() {1.5, 2.5, 1, 5}, StationWithDay("1,12,14").OccupancyData)
    End Sub

    <Fact>
    Public Sub CountsInvalidOccupancyOfOneDetector()
        Dim station As clsStation = StationWithDay("1,12,14")
        Assert.Equal(0, station(1))
        Assert.Equal(2, station(2))
        Assert.Equal("Data array mismatch", Assert.Throws(Of clsCustomException)(Function() station(3)).Message)
    End Sub

    <Fact>
    Public Sub AvailableDatesAreThoseAllDetectorsShare()
        Dim station As clsStation = StationWithDay("1,12,14")
        station.ReferenceDataFile(New clsDataFile(WriteTraffic("20040316.traffic", "12.v30=1", "12.c30=1", "14.c30=1")))
        Assert.Equal(New Date() {#3/15/2004#}, station.GetAvailableVolDates())
        Assert.Equal(New Date() {#3/15/2004#, #3/16/2004#}, station.GetAvailableOccDates())
    End Sub

    <Fact>
    Public Sub RefusesNothingAsDataFile()
        Dim e = Assert.Throws(Of clsMissingDataException)(Sub() StationWithDay("1,12").ReferenceDataFile(Nothing))
        Assert.Equal("clsStation.ReferenceDataFile", e.CallingFunction)
    End Sub

End Class

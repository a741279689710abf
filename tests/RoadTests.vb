''' <summary>
''' Checks clsRoad, building roads from a road file against a fixed station file with station 1 (12
''' and 14), station 7 (12 and -14) and station 9 (12). Road lines are "name,stations". Lines
''' starting with ";" and blank lines are skipped. "END" stops a road's list, so I-5 gets only
''' station 1. SR-520 then gets only 7, because 1 already belongs to I-5 and 3 is not in the station
''' file. An overflowing number raises a formatting error. Data follows each station's rule: station
''' 7's volume is 5-1=4 and its occupancy is (2-1)/2=0.5, while 5000 counts as 0 in the occupancy
''' averages. A road's available dates join its stations' dates, so station 9 alone brings in the
''' next day until that file is removed.
''' </summary>
Public Class RoadTests

    Private Function RoadsFromFile(ByVal ParamArray lines() As String) As ArrayList
        Return clsRoad.BuildRoadsFromFile(WriteText("roads.txt", lines), _
                                          WriteText("stations.txt", "1,12,14", "7,12,-14", "9,12"))
    End Function

    <Fact>
    Public Sub LoadsRoadsGivingEachStationToOneRoad()
        Dim roads As ArrayList = RoadsFromFile("; road, stations", "I-5,1,END,7", "", "SR-520,7,1,3")
        Dim first As clsRoad = roads(0), second As clsRoad = roads(1)
        Assert.Equal(2, roads.Count)
        Assert.Equal("I-5", first.RoadName)
        Assert.Equal(New Object() {1}, first.StationList.ToArray())
        Assert.Equal(New Object() {7}, second.StationList.ToArray())
        second.AddStationListToRoad(New ArrayList From {New clsStation(3, "ramp")})
        Assert.Equal(New Object() {7, 3}, second.StationList.ToArray())
    End Sub

    <Fact>
    Public Sub MissingOrMalformedRoadFileIsReported()
        File.Delete("noroads.txt")
        Assert.Throws(Of clsCustomException)(Function() clsRoad.BuildRoadsFromFile("noroads.txt", WriteText("stations.txt", "1,12")))
        Dim malformed = Assert.Throws(Of clsCustomException)(Function() RoadsFromFile("I-5,1", "SR-520,99999999999"))
        Assert.Contains("proper formatting", malformed.DebugMessage)
    End Sub

    <Fact>
    Public Sub ReadsOccupancyAndVolumeOverTheRoadRange()
        Dim road As clsRoad = CType(RoadsFromFile("I-5,1,7")(0), clsRoad)
        road.ReferenceDataFile(WriteDay())
        road.StartDate = Six
        road.EndDate = TwoPastSix
        Dim occupancy As ArrayList = road.OccupancyData
        Assert.Equal(New Double() {1.5, 2.5, 1, 5}, occupancy(0))
        Assert.Equal(New Double() {0.5, 2.5, 0, 5}, occupancy(1))
        Dim volume As ArrayList = road.VolumeData
        Assert.Equal(New Short() {6, 8, -1, 12}, volume(0))
        Assert.Equal(New Short() {4, 4, -1, 4}, volume(1))
    End Sub

    <Fact>
    Public Sub AvailableDatesJoinStationsAndFollowDetachedFiles()
        Dim road As clsRoad = CType(RoadsFromFile("I-5,1,9")(0), clsRoad)
        Dim nextDay As New clsDataFile(WriteTraffic("20040316.traffic", "12.v30=1", "12.c30=1", "14.c30=1"))
        road.ReferenceDataFile(WriteDay())
        road.ReferenceDataFile(nextDay)
        Assert.Equal(New Object() {#3/15/2004#, #3/16/2004#}, road.AvailableVolDates.ToArray())
        Assert.Equal(New Object() {#3/15/2004#, #3/16/2004#}, road.AvailableOccDates.ToArray())
        road.RemoveDataFile(nextDay)
        Assert.Equal(New Object() {#3/15/2004#}, road.AvailableVolDates.ToArray())
    End Sub

End Class

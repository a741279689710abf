''' <summary>
''' Checks clsDetector reading one detector's 30-second samples between a start and end time from
''' attached files. WriteDay puts values at sample 720, which is 06:00, so 06:00 to 06:02 reads four
''' samples. Volume 41 reads back as -1. c30 divides by 18, so 36 gives 2 and 5000 gives -1. o30
''' divides by 10, so 255 gives 25.5, 1000 gives 100 and 1001 gives -1. A range from 23:59 to 00:01
''' takes samples 2878 and 2879 of one day and 0 and 1 of the next, and it throws until the second
''' day is attached. DataArraySize gives the span over the interval less one: 120 s / 30 = 4 gives
''' 3, and an interval of 0 throws. ReferenceDataFile returns False for a file without the
''' detector's entries. Occupancy dates count c30 or o30 entries.
''' </summary>
Public Class DetectorTests

    <Fact>
    Public Sub ReadsVolumeFromTheStartOffsetWithOverRangeAsMinusOne()
        Dim detector As New clsDetector(12, Six, TwoPastSix)
        Assert.True(detector.ReferenceDataFile(WriteDay()))
        Assert.Equal(New Short() {5, 6, -1, 8}, detector.VolumeData)
    End Sub

    <Fact>
    Public Sub ReadsAcrossMidnightAndNeedsEveryDay()
        Dim detector As New clsDetector(12, #3/15/2004 11:59:00 PM#, #3/16/2004 12:01:00 AM#)
        detector.ReferenceDataFile(New clsDataFile(WriteTraffic("20040315.traffic", "12.v30@2878=7 9")))
        Dim e = Assert.Throws(Of clsMissingDataException)(Function() detector.VolumeData)
        Assert.Equal(#3/16/2004#, e.DataDate)
        Assert.Equal(12, e.DetectorNumber)
        Assert.Equal("clsDetector.VolumeData", e.CallingFunction)
        Assert.NotNull(e.DebugMessage)

        detector.ReferenceDataFile(New clsDataFile(WriteTraffic("20040316.traffic", "12.v30@0=3 4")))
        Assert.Equal(New Short() {7, 9, 3, 4}, detector.VolumeData)
    End Sub

    <Fact>
    Public Sub ScalesC30AndO30OccupancyWithOverRangeAsMinusOne()
        Dim file As New clsDataFile(WriteTraffic("20040315.traffic", "12.c30=36 90 5000 0", "14.o30=255 1001 0 1000"))
        Dim c30 As New clsDetector(12, Six, TwoPastSix), o30 As New clsDetector(14, Six, TwoPastSix)
        c30.ReferenceDataFile(file)
        o30.ReferenceDataFile(file)
        Assert.Equal(New Double() {2, 5, -1, 0}, c30.OccupancyData)
        Assert.Equal(New Double() {25.5, -1, 0, 100}, o30.OccupancyData)
    End Sub

    <Fact>
    Public Sub SizesDataArrayByInterval()
        Assert.Equal(3, clsDetector.DataArraySize(Six, TwoPastSix, 30))
        Assert.Equal(2879, clsDetector.DataArraySize(#3/15/2004#, #3/16/2004#, 30))
        Dim e = Assert.Throws(Of clsCustomException)(Function() clsDetector.DataArraySize(Six, TwoPastSix, 0))
        Assert.Equal("clsDetector.DataArraySize", e.CallingFunction)
    End Sub

    <Fact>
    Public Sub AttachesOnlyFilesWithItsEntriesAndDetaches()
        Dim day As clsDataFile = WriteDay()
        Dim other As New clsDataFile(WriteTraffic("20040316.traffic", "12.c30=1"))
        Dim detector As New clsDetector(12)
        Assert.False(detector.ReferenceDataFile(New clsDataFile(WriteTraffic("20040317.traffic", "14.v30=1"))))
        detector.ReferenceDataFile(day)
        detector.ReferenceDataFile(other)
        Assert.Equal(New Date() {#3/15/2004#}, detector.AvailableVolDates)
        Assert.Equal(New Date() {#3/15/2004#, #3/16/2004#}, detector.AvailableOccDates)
        detector.RemoveDataFile(day)
        Assert.Empty(detector.AvailableVolDates)
    End Sub

End Class

''' <summary>
''' Checks clsDataFile against small zip archives written by WriteTraffic, each named by its
''' yyyyMMdd date. As the assertions show, GetFileIndex gives an entry's position in the archive or
''' -1, so "14.o30" is at 1 after "12.v30". Equals holds for two objects opened under the same name
''' and fails for another day's file. AvailableDetectors lists each detector number once in order
''' and ignores entries such as "readme". The default indexer returns "c30" when a detector has both
''' formats, "o30" when it has only that one, and throws clsMissingDataException carrying the date
''' and detector when it has neither. A name without a date, a missing file and a non-zip file each
''' raise their own reported error.
''' </summary>
Public Class DataFileTests

    <Fact>
    Public Sub OpensArchiveWithItsDateAndEntries()
        Dim file As New clsDataFile(WriteTraffic("20040315.traffic", "12.v30=1", "14.o30=1"))
        Assert.Equal(#3/15/2004#, file.DataDate)
        Assert.Equal("20040315.traffic", file.FileName)
        Assert.Equal(1, file.GetFileIndex("14.o30"))
        Assert.Equal(-1, file.GetFileIndex("14.v30"))
        Assert.True(file.Equals(New clsDataFile("20040315.traffic")))
        Assert.False(file.Equals(New clsDataFile(WriteTraffic("20040316.traffic", "12.v30=1"))))
    End Sub

    <Fact>
    Public Sub ListsEachDetectorOnce()
        Dim file As New clsDataFile(WriteTraffic("20040315.traffic", "12.v30=1", "readme=1", "12.c30=1", "14.o30=1", "14.v30=1"))
        Assert.Equal(New Object() {12, 14}, file.AvailableDetectors.ToArray())
    End Sub

    <Fact>
    Public Sub OccupancyFormatPrefersC30AndNeedsAnEntry()
        Dim file As New clsDataFile(WriteTraffic("20040315.traffic", "12.o30=1", "12.c30=1", "14.o30=1", "16.v30=1"))
        Assert.Equal("c30", file(12))
        Assert.Equal("o30", file(14))
        Dim e = Assert.Throws(Of clsMissingDataException)(Function() file(16))
        Assert.Equal(16, e.DetectorNumber)
        Assert.Equal(#3/15/2004#, e.DataDate)
        Assert.Equal("clsDataFile.OccupancyFormat", e.CallingFunction)
    End Sub

    <Fact>
    Public Sub NameWithoutDateIsADateConversionError()
        Dim e = Assert.Throws(Of clsCustomException)(Function() New clsDataFile(WriteTraffic("day.traffic", "12.v30=1")))
        Assert.Equal("Date conversion error", e.Message)
    End Sub

    <Fact>
    Public Sub MissingOrCorruptArchiveIsReported()
        File.Delete("20040101.traffic")
        Dim missing = Assert.Throws(Of clsMissingDataException)(Function() New clsDataFile("20040101.traffic"))
        Assert.Equal("clsDataFile.New(byval FileName as String)", missing.CallingFunction)
        Dim corrupt = Assert.Throws(Of clsCustomException)(Function() New clsDataFile(WriteText("20040102.traffic", "not a zip")))
        Assert.Equal("clsdatafile.getfilelist", corrupt.CallingFunction)
        Assert.Contains("corrupt", corrupt.DebugMessage)
    End Sub

End Class

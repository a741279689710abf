' Tests write their files under the same bare names, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Writes test input into the working directory under bare names, as clsDataFile reads them.
''' </summary>
Module TrafficFiles

    ''' <summary>
    ''' Writes a .traffic archive. Each entry is "name=values" or "name@sample=values": a whole
    ''' day of 2880 samples, zero but for the values placed from the sample given (720, 06:00, by
    ''' default), one byte a value for .v30 and two bytes big-endian for .c30 and .o30.
    ''' </summary>
    Function WriteTraffic(ByVal name As String, ByVal ParamArray entries() As String) As String
        File.Delete(name)
        Using archive As ZipArchive = ZipFile.Open(name, ZipArchiveMode.Create)
            For Each entry As String In entries
                Dim parts() As String = entry.Split("="c)
                Dim head() As String = (parts(0) & "@720").Split("@"c)
                Dim width As Integer = If(head(0).EndsWith(".v30"), 1, 2)
                Dim data(2880 * width - 1) As Byte
                Dim sample As Integer = CInt(head(1))
                For Each value As String In parts(1).Split(" "c)
                    For b As Integer = 0 To width - 1
                        data(sample * width + b) = CByte((CInt(value) >> (8 * (width - 1 - b))) And 255)
                    Next
                    sample += 1
                Next
                Using stream As Stream = archive.CreateEntry(head(0)).Open()
                    stream.Write(data, 0, data.Length)
                End Using
            Next
        End Using
        Return name
    End Function

    ''' <summary>The day most tests read: at 06:00, detectors 12 and 14 with four values each.</summary>
    Function WriteDay() As clsDataFile
        Return New clsDataFile(WriteTraffic("20040315.traffic", "12.v30=5 6 41 8", "12.c30=36 90 18 180", _
                                            "14.v30=1 2 3 4", "14.c30=18 5000 18 5000"))
    End Function

    Function WriteText(ByVal name As String, ByVal ParamArray lines() As String) As String
        File.WriteAllLines(name, lines)
        Return name
    End Function

    ReadOnly Property Six As Date = #3/15/2004 6:00:00 AM#
    ReadOnly Property TwoPastSix As Date = #3/15/2004 6:02:00 AM#

End Module

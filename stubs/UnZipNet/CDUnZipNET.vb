''' <summary>
''' Stand-in for the third-party CDUnZipNET unzip component, which no registry serves. It holds
''' only the members SELNEVEX calls and does the work with System.IO.Compression: setting ActionDZ
''' runs that action on the archive named by ZIPFile.
''' </summary>
Public Class CDUnZipNET

    Public Enum DUZACTION
        acioZIEnumerate
        acioZIInfo
        UNZIP_FILETOMEM
    End Enum

    Public ZIPFile As String
    Public Filespec As String
    Public UnZIPIndex As Integer
    Public ReturnCount As Integer
    Public zi_FileName As String
    ''' <summary>StartingOffsetH and MemoryBlockSizeH hold the high 32 bits.</summary>
    Public StartingOffset, StartingOffsetH As Integer
    Public MemoryBlockSize, MemoryBlockSizeH As Integer
    Public MemoryBlock As Byte()

    ''' <summary>The entry names the last acioZIEnumerate read, in archive order.</summary>
    Private m_strEntryNames As String()

    Public WriteOnly Property ActionDZ() As DUZACTION
        Set(ByVal Value As DUZACTION)
            ' A missing or unreadable archive raises the framework's own exception here.
            Select Case Value
                Case DUZACTION.acioZIEnumerate
                    Using archive As ZipArchive = Compression.ZipFile.OpenRead(ZIPFile)
                        m_strEntryNames = archive.Entries.Select(Function(entry) entry.FullName).ToArray()
                    End Using
                    ReturnCount = m_strEntryNames.Length
                Case DUZACTION.acioZIInfo
                    ' Names the entry at UnZIPIndex.
                    zi_FileName = m_strEntryNames(UnZIPIndex)
                Case DUZACTION.UNZIP_FILETOMEM
                    Dim offset As Long = Join64(StartingOffsetH, StartingOffset)
                    Dim size As Long = Join64(MemoryBlockSizeH, MemoryBlockSize)
                    Dim data As New MemoryStream()
                    Using archive As ZipArchive = Compression.ZipFile.OpenRead(ZIPFile), _
                          entry As Stream = archive.Entries(UnZIPIndex).Open()
                        entry.CopyTo(data)
                    End Using
                    ' Where the entry holds fewer bytes than asked for, the size becomes the count
                    ' given.
                    Dim count As Long = Math.Max(0, Math.Min(size, data.Length - offset))
                    MemoryBlock = New Byte(CInt(count) - 1) {}
                    If count > 0 Then Array.Copy(data.GetBuffer(), offset, MemoryBlock, 0, count)
                    MemoryBlockSize = CInt(count)
                    MemoryBlockSizeH = 0
            End Select
        End Set
    End Property

    Private Shared Function Join64(ByVal high As Integer, ByVal low As Integer) As Long
        Return (CLng(high) << 32) Or (CLng(low) And &HFFFFFFFFL)
    End Function

End Class

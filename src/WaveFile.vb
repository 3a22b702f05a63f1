''' <summary>
''' Loads a whole 16-bit stereo PCM WAV file into memory, validates its header and reads samples as
''' 4-byte frames from DataStart. Level yields each channel's peak, and SplitPositions compares
''' every block against those peaks to find cut frames. Write then slices the byte array at them and
''' saves each slice through Save with a 44-byte header.
''' </summary>
Friend Class WaveFile
    Public Bytes As Byte(), Rate, DataStart, Frames As Integer

    Public Sub New(path As String, rate As Integer)
        ' Checked first, since the whole file goes into one Integer-indexed array.
        Check(New FileInfo(path).Length <= Integer.MaxValue, ERR_MSG_010)
        Bytes = File.ReadAllBytes(path)
        Me.Rate = rate
        Check(Id(0) = WAV_RIFF, ERR_WAV_RIFF)
        Check(Id(8) = WAV_WAVE, ERR_WAV_WAVE)
        Dim fmt = DATA_NO_SET, pos = 12
        ' Walks the chunks after the 12-byte RIFF header; each chunk starts with an 8-byte id and
        ' size.
        While pos + 8 <= Bytes.Length
            Dim size = BitConverter.ToUInt32(Bytes, pos + 4)
            If Id(pos) = "fmt " Then fmt = pos + 8
            ' Frames counts 4-byte frames; a later data chunk overrides an earlier one.
            If Id(pos) = "data" Then DataStart = pos + 8 : Frames = size \ 4
            ' Odd sizes skip one pad byte; a 16-byte fmt chunk at 12 moves pos to 36.
            pos += 8 + size + (size And 1)
        End While
        Check(fmt <> DATA_NO_SET, ERR_WAV_FMTC)
        ' Offsets in the fmt body: tag 1 means PCM, then channels at 2, rate at 4, and bits per
        ' sample at 14.
        Check(BitConverter.ToInt16(Bytes, fmt) = 1, ERR_WAV_FOMT)
        Check(BitConverter.ToInt16(Bytes, fmt + 2) = 2, ERR_WAV_STRO)
        Check(BitConverter.ToInt32(Bytes, fmt + 4) = rate, ERR_WAV_SMPL)
        Check(BitConverter.ToInt16(Bytes, fmt + 14) = 16, ERR_WAV_BITR)
        Check(DataStart <> DATA_INIT_SET, ERR_WAV_DATA)
    End Sub

    Private Shared Sub Check(ok As Boolean, message As String)
        If Not ok Then Throw New Exception(message)
    End Sub

    Private Function Id(pos As Integer) As String
        Return If(pos + 4 <= Bytes.Length, Text.Encoding.ASCII.GetString(Bytes, pos, 4), "")
    End Function

    Private Function Sample(frame As Integer, ch As Integer) As Integer
        ' Widened before Abs so that -32768 gives 32768 instead of overflowing Int16.
        Return Math.Abs(CInt(BitConverter.ToInt16(Bytes, DataStart + frame * 4 + ch * 2)))
    End Function

    Public Function Level() As Integer()
        Dim result(STATUS_CH1) As Integer
        For f = 0 To Frames - 1
            For ch = STATUS_CH0 To STATUS_CH1
                result(ch) = Math.Max(result(ch), Sample(f, ch))
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' The frames in the middle of each long enough silence between sounds.
    ''' </summary>
    Public Function SplitPositions(level As Integer(), ratio As Double, time As Double) As List(Of Integer)
        Dim block = Rate \ BUFUNIT, run = CNT_MIN, sound = False, result As New List(Of Integer)
        For b = 0 To Frames \ block - 1
            Dim status = STATUS_SILENT
            For f = b * block To b * block + block - 1
                For ch = STATUS_CH0 To STATUS_CH1
                    ' A block is silent only if no sample exceeds that channel's peak times ratio.
                    If Sample(f, ch) > level(ch) * ratio Then status = STATUS_NONE_SILENT
                Next
            Next
            If status = STATUS_SILENT Then
                run += CNT_STEP
            Else
                ' A gap counts only if it follows an earlier sound and lasts at least time *
                ' BUFUNIT blocks, so leading and trailing silence never cut; b - run is its first
                ' block, and the cut lands mid-gap.
                If sound And run >= time * BUFUNIT Then result.Add((b - run + run \ CNT_STEP2) * block)
                sound = True : run = CNT_MIN
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Writes each song, from one position to the next, beside the source: live.wav gives live-01.wav
    ''' </summary>
    Public Sub Write(path As String, positions As List(Of Integer))
        Dim start = CNT_MIN
        ' The end frame is appended to the caller's list so that the last song reaches the end of
        ' the data.
        positions.Add(Frames)
        For n = 1 To positions.Count
            Save(IO.Path.ChangeExtension(path, Nothing) & WAV_SUB.Insert(1, n.ToString(WAV_FORMAT)), Rate, Bytes, DataStart + start * 4, (positions(n - 1) - start) * 4)
            start = positions(n - 1)
        Next
    End Sub

    Public Shared Sub Save(path As String, rate As Integer, data As Byte(), start As Integer, size As Integer)
        Using w As New BinaryWriter(File.Create(path))
            ' RIFF size is 36 plus data, which is the rest of the 44-byte header after the RIFF id
            ' and size.
            w.Write(WAV_RIFF.ToCharArray()) : w.Write(36 + size) : w.Write((WAV_WAVE & "fmt ").ToCharArray())
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(2)) : w.Write(rate) : w.Write(rate * 4)
            w.Write(CShort(4)) : w.Write(CShort(16)) : w.Write("data".ToCharArray()) : w.Write(size)
            w.Write(data, start, size)
        End Using
    End Sub
End Class

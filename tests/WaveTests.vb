''' <summary>
''' xUnit tests that build WAV files through WaveFile.Save from counted quiet and loud blocks, so
''' expected cut frames follow from the counts. They check splitting both through the form and
''' directly, and they check that bad headers are rejected.
''' </summary>
Public Class WaveTests
    Const Rate = 44100, Block = Rate \ BUFUNIT

    ' Writes blocks of 0.1 s, by turns quiet and loud, in the counts given.
    Private Function Wave(ParamArray blocks As Integer()) As String
        ' The fixed seed repeats the quiet noise, which stays within ±50, while loud samples are
        ' 10000.
        Dim random As New Random(1), data As New List(Of Byte)
        For i = 0 To blocks.Length - 1
            For s = 1 To blocks(i) * Block * 2
                data.AddRange(BitConverter.GetBytes(CShort(If(i Mod 2 = 1, 10000, random.Next(-50, 51)))))
            Next
        Next
        Dim path = IO.Path.GetTempPath() & IO.Path.GetRandomFileName() & ".wav"
        WaveFile.Save(path, Rate, data.ToArray(), 0, data.Count)
        Return path
    End Function

    <Fact>
    Public Sub SplitsAtTheGapsFromTheWindow()
        ' 45 blocks: sounds at 0-4, 20-24 and 40-44, with 15-block gaps between them.
        Dim path = Wave(0, 5, 15, 5, 15, 5), source = IO.File.ReadAllBytes(path)
        Dim form As New MainForm, closer As New Windows.Forms.Timer With {.Enabled = True}
        ' Ends the message box of a failed job.
        AddHandler closer.Tick, Sub() Windows.Forms.Application.ExitThread()
        form.Show()
        form.RateList.SelectedIndex = 0
        form.SilentFile.Text = Wave(10)
        form.SplitFile.Text = path
        form.SampleButton.PerformClick()
        Assert.Equal(DISC_PROCS_003, form.Status.Text)
        form.SplitButton.PerformClick()
        Assert.Equal(DISC_PROCS_005 & 3 & DISC_PROCS_006 & DISC_PROCS_009, form.Status.Text)
        ' Mid-gap cuts: 5 + 15 \ 2 = 12 and 25 + 7 = 32, and 45 is the end.
        Dim bounds = {0, 12, 32, 45}
        For n = 1 To 3
            Dim song = IO.File.ReadAllBytes(path.Replace(".wav", "-0" & n & ".wav"))
            ' Both sides skip the 44-byte header.
            Assert.Equal(source.Skip(44 + bounds(n - 1) * Block * 4).Take((bounds(n) - bounds(n - 1)) * Block * 4), song.Skip(44))
        Next
    End Sub

    <Fact>
    Public Sub SplitsOnlyLongGapsBetweenSounds()
        ' A threshold of 50 * 1.4 = 70 leaves all noise silent; the 11-block gap is too short for
        ' 1.2 s, while the 12-block one from block 36 cuts at 36 + 6.
        Assert.Equal({(36 + 6) * Block}, New WaveFile(Wave(15, 5, 11, 5, 12, 5, 15), Rate).SplitPositions({50, 50}, 1.4, 1.2))
    End Sub

    <Theory>
    <InlineData(0, 0, ERR_WAV_RIFF)>
    <InlineData(8, 0, ERR_WAV_WAVE)>
    <InlineData(12, 0, ERR_WAV_FMTC)>
    <InlineData(20, 3, ERR_WAV_FOMT)>
    <InlineData(22, 1, ERR_WAV_STRO)>
    <InlineData(24, 48000, ERR_WAV_SMPL)>
    <InlineData(34, 8, ERR_WAV_BITR)>
    <InlineData(36, 0, ERR_WAV_DATA)>
    Public Sub RejectsEachHeaderFault(offset As Integer, patch As Integer, message As String)
        Dim path = Wave(1), bytes = IO.File.ReadAllBytes(path)
        ' The 4-byte write also clobbers the next field (at 34 it hits the data id), so each
        ' expected message relies on the constructor's check order.
        BitConverter.GetBytes(patch).CopyTo(bytes, offset)
        IO.File.WriteAllBytes(path, bytes)
        Assert.Equal(message, Assert.Throws(Of Exception)(Function() New WaveFile(path, Rate)).Message)
    End Sub
End Class

''' <summary>
''' Window that splits a 16-bit stereo WAV recording into songs at its silent gaps. The user sets a
''' sample rate, a threshold ratio and a minimum gap time, then picks a silence sample and a file to
''' split, by click or by drop. Sampling must run first because it stores per-channel peaks in
''' Level. The split step then combines those peaks with the ratio and time to find cut frames
''' before WaveFile writes the songs.
''' </summary>
Public Class MainForm
    Inherits Form

    Friend WithEvents RateList As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents RatioBox As New TextBox With {.Text = SC_007}
    Friend WithEvents TimeBox As New TextBox With {.Text = SC_006}
    Friend WithEvents SilentFile As New Label With {.Text = SC_004, .AllowDrop = True}
    Friend WithEvents SampleButton As New Button With {.Text = "無音ﾃﾞｰﾀ ｻﾝﾌﾟﾘﾝｸﾞ"}
    Friend WithEvents SplitFile As New Label With {.Text = SC_005, .AllowDrop = True}
    Friend WithEvents SplitButton As New Button With {.Text = "分割"}
    Friend WithEvents Status As New Label
    ''' <summary>
    ''' Peaks from the last successful sampling; Nothing before that or after a failure, which
    ''' blocks splitting.
    ''' </summary>
    Private Level As Integer()

    Public Sub New()
        Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
        panel.Controls.AddRange({New Label With {.Text = SC_003}, RateList, New Label With {.Text = SC_001}, RatioBox,
            New Label With {.Text = SC_002}, TimeBox, SilentFile, SampleButton, SplitFile, SplitButton, Status})
        For Each control As Control In panel.Controls
            control.AutoSize = True
        Next
        RateList.Items.AddRange({SL_441, SL_480})
        Controls.Add(panel)
        Width = 480 : Height = 340
    End Sub

    Private Sub File_Click(sender As Object, e As EventArgs) Handles SilentFile.Click, SplitFile.Click
        Using dialog As New OpenFileDialog With {.Filter = FILE_SELECT_MSG}
            ' sender is late bound, so one handler sets the text of whichever label was clicked.
            If dialog.ShowDialog(Me) = DialogResult.OK Then sender.Text = dialog.FileName
        End Using
    End Sub

    Private Sub File_DragEnter(sender As Object, e As DragEventArgs) Handles SilentFile.DragEnter, SplitFile.DragEnter
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub File_DragDrop(sender As Object, e As DragEventArgs) Handles SilentFile.DragDrop, SplitFile.DragDrop
        ' Only the first dropped file is kept.
        sender.Text = e.Data.GetData(DataFormats.FileDrop)(0)
    End Sub

    Private Sub SampleButton_Click() Handles SampleButton.Click
        If SilentFile.Text = SC_004 Then Fail(ERR_MSG_003) : Return
        If RateList.SelectedIndex = DATA_NO_SET Then Fail(ERR_MSG_004) : Return
        ShowStatus(DISC_PROCS_001)
        Try
            ' The item's text converts to the Integer rate that the file header must match.
            Level = New WaveFile(SilentFile.Text, RateList.Text).Level()
            ShowStatus(DISC_PROCS_003)
        Catch ex As Exception
            ' Clearing Level stops a later split from using an earlier sample's peaks.
            Level = Nothing : ShowStatus(DISC_PROCS_002) : Fail(ex.Message)
        End Try
    End Sub

    Private Sub SplitButton_Click() Handles SplitButton.Click
        If RateList.SelectedIndex = DATA_NO_SET Then Fail(ERR_MSG_004) : Return
        ' Checked here because the text converts implicitly to Double when passed to
        ' SplitPositions.
        If Not IsNumeric(RatioBox.Text) Then Fail(ERR_MSG_005) : Return
        If SplitFile.Text = SC_005 Then Fail(ERR_MSG_006) : Return
        If Level Is Nothing Then Fail(ERR_MSG_007) : Return
        If Not IsNumeric(TimeBox.Text) Then Fail(ERR_MSG_008) : Return
        ShowStatus(DISC_PROCS_004)
        Try
            Dim wave As New WaveFile(SplitFile.Text, RateList.Text)
            Dim positions = wave.SplitPositions(Level, RatioBox.Text, TimeBox.Text)
            If positions.Count = CNT_MIN Then Throw New Exception(ERR_MSG_009)
            ' & binds looser than +, so the number is computed before concatenation; Write later
            ' adds the end frame as a final cut.
            Dim songs = DISC_PROCS_005 & positions.Count + CNT_STEP & DISC_PROCS_006
            ShowStatus(songs & DISC_PROCS_008)
            wave.Write(SplitFile.Text, positions)
            ShowStatus(songs & DISC_PROCS_009)
        Catch ex As Exception
            ShowStatus(DISC_PROCS_007) : Fail(ex.Message)
        End Try
    End Sub

    Private Sub ShowStatus(text As String)
        Status.Text = text
        ' Refresh repaints now, because the work blocks the UI thread until the handler returns.
        Status.Refresh()
    End Sub

    Private Sub Fail(message As String)
        MessageBox.Show(Me, message, TITLE_ERR_MSG)
    End Sub
End Class

' Builds a playlist of media files and plays a chosen one through a player shown in an embedded
' preview panel. Form load creates the player, preview and reader and binds the preview to the
' player. The add button probes each picked file with the reader before listing it.
' Double-clicking a row loads and plays that file, and a one-second timer started by playback and
' stopped by pause or stop shows the player position.
Imports PelreNex.SDK
Public Class Form1


    ''' <summary>
    ''' These three stay Nothing until Form1_Load runs, and every handler below relies on them being
    ''' set.
    ''' </summary>
    Public player As LFile = Nothing
    Public preview As LPreview = Nothing
    Public reader As LReader = Nothing
    Private WithEvents playlistTimer As New Timer()

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        player = New LFile
        preview = New LPreview
        reader = New LReader
        ' Preview output is drawn into previewPanel's window handle, and the next line makes the
        ' player its source.
        preview.PreviewEnable(previewPanel.Handle, True, True)
        preview.PreviewObject(player)
        preview.SetProps("ui_framework", "winform")
        preview.SetProps("timecode.preview", "true")
        preview.SetProps("audio_meter", "false")
        preview.SetProps("status", "program")
        preview.SetProps("name", "PGM")
        player.SetProps("loop", "true")
        ' One second matches the seconds resolution of the time label.
        playlistTimer.Interval = 1000
    End Sub


    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        Dim openFileDialog As New OpenFileDialog()

        openFileDialog.Filter = "All Videos|*.wmv;*.avi;*.mpg;*.mpeg;*.mp4;*.mov;*.ts;*.mkv;*.webm;*.gfx;*.dv;*.flv;*.vob;*.mts;*.mxf;*.bmp;*.jpeg;*.jpg;*.png;*.plf;*.m2p|Avi Video|*.avi|Windows Media|*.wmv|Mpeg Media|*.mpg;*.mpeg|Mp4 Media|*.mp4|M2P Media|*.m2p|MOV Media|*.mov|TS Media|*.ts|Matruska Media|*.mkv|Webm Media|*.webm|Gfx Media|*.gfx|DV Media|*.dv|DVD Media|*.vob|Mxf Media|*.mxf|Mts Media|*.mts|Jpeg Media|*.jpg;*.jpeg|Bmp Media|*.bmp|Png Media|*.png|Playlist|*.plf"
        openFileDialog.Title = ChrW(&H9D) & "Add Media"
        openFileDialog.Multiselect = True


        If openFileDialog.ShowDialog() = DialogResult.OK Then
            If openFileDialog.FileNames.Length > 0 Then
                For Each item As String In openFileDialog.FileNames

                    ' Open the file with the reader
                    reader.Open(item)
                    ' The single reader is reused, so each Open replaces the previously probed
                    ' file.
                    Dim duration As Double = reader.GetDurationMs()
                    Dim timeSpan As TimeSpan = TimeSpan.FromMilliseconds(duration)
                    ' Days are counted into the hours, so a 25-hour clip shows as 25:00:00.
                    Dim formattedTime As String = (timeSpan.Days * 24 + timeSpan.Hours).ToString("00") & timeSpan.ToString("\:mm\:ss")
                    ' Columns are path, duration and format; for example 1080 high at 25 fps gives
                    ' "1080p25". The path column is the "File" cell that the double-click handler
                    ' reads back.
                    playlist.Rows.Add(item, formattedTime, reader.GetHeight() & "p" & reader.GetFps())

                Next
            End If
        End If
    End Sub

    Private Sub playlist_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles playlist.CellDoubleClick
        ' Header clicks report row index -1 and are ignored.
        If e.RowIndex >= 0 Then
            Dim file As String = playlist.Rows(e.RowIndex).Cells("File").Value.ToString()
            player.FileNameSet(file)
            player.Play()
            playlistTimer.Start()
        End If
    End Sub

    Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnPlay.Click
        player.Play()
        playlistTimer.Start()
    End Sub

    Private Sub playlistTimer_Tick(sender As Object, e As EventArgs) Handles playlistTimer.Tick
        Dim posMs As Double = player.PosGet()
        Dim timeSpan As TimeSpan = TimeSpan.FromMilliseconds(posMs)
        ' Uses the same formatting as the playlist, so 3723500 ms shows as 01:02:03.
        Dim formattedTime As String = (timeSpan.Days * 24 + timeSpan.Hours).ToString("00") & timeSpan.ToString("\:mm\:ss")
        lblTime.Text = formattedTime
    End Sub

    Private Sub btnPause_Click(sender As Object, e As EventArgs) Handles btnPause.Click
        player.Pause()
        ' Stopping the timer freezes the label at the paused position.
        playlistTimer.Stop()
    End Sub

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        player.Stop()
        playlistTimer.Stop()
    End Sub

    
End Class

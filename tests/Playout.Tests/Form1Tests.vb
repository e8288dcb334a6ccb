Imports System.IO
Imports System.Linq

Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' A new form is built for each test, because xUnit makes a fresh instance of the test class
    ''' per test and calls Dispose afterwards.
    ''' </summary>
    Private ReadOnly form As New Form1()

    Public Sub New()
        ' Showing the form and pumping for 100 ms lets the form create its handles and run its
        ' load handlers before any test starts.
        form.Show()
        Pump(100)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        form.Dispose()
    End Sub

    Private Shared Function Media(name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "media", name)
    End Function

    ''' <summary>
    ''' The tests run on the form's UI thread, so timer ticks and other queued messages are only
    ''' handled while this loop calls DoEvents; the 10 ms sleep keeps the loop from spinning.
    ''' </summary>
    Private Shared Sub Pump(ms As Integer)
        Dim endAt As DateTime = DateTime.Now.AddMilliseconds(ms)
        While DateTime.Now < endAt
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        ' Flattens the control tree recursively, listing each control before its children.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Function Find(Of T As Control)(name As String) As T
        ' The name lookup only covers controls placed directly on the form; for any other name the
        ' cast yields Nothing.
        Return CType(form.Controls(name), T)
    End Function

    Private Sub Click(name As String)
        Find(Of Button)(name).PerformClick()
    End Sub

    Private Sub DoubleClickRow(row As Integer)
        Dim grid As DataGridView = Find(Of DataGridView)("playlist")
        ' Calls the protected OnCellDoubleClick through reflection, which raises CellDoubleClick
        ' for column 0 of the given row without any mouse input.
        GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(grid, New Object() {New DataGridViewCellEventArgs(0, row)})
    End Sub

    Private ReadOnly Property TimeText As String
        Get
            Return Find(Of Label)("lblTime").Text
        End Get
    End Property

    Private Function PlayerStatus() As Integer
        ' Stays -1 unless StatusGet writes a value into it.
        Dim status As Integer = -1
        form.player.StatusGet(status)
        Return status
    End Function

    <Fact>
    Public Sub StartShowsBlackPreviewEmptyPlaylistAndZeroTime()
        Assert.Equal(Drawing.Color.Black, Find(Of Panel)("previewPanel").BackColor)
        Assert.Equal(0, Find(Of DataGridView)("playlist").Rows.Count)
        Assert.Equal("00:00:00", TimeText)
        Assert.NotNull(form.player)
        Assert.NotNull(form.preview)
        Assert.NotNull(form.reader)
    End Sub

    <Fact>
    Public Sub AddFileListsEachChosenFileWithDurationAndResolution()
        Dim files As String() = {Media("clip1080p25.mp4"), Media("clip720p50.mkv"), Media("clip25h.mkv")}
        ' The Open dialog is modal and blocks the click below, so this timer fires inside the
        ' dialog's message loop, takes it as the last open form and fills it in.
        Dim answer As New Timer() With {.Interval = 500}
        AddHandler answer.Tick,
            Sub()
                answer.Stop()
                Dim dialog As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                Dim controls = AllControls(dialog).ToList()
                Dim label As Control = controls.First(Function(c) c.Text = "File name:")
                ' Chooses the ComboBox whose top edge is closest to the "File name:" label.
                Dim nameBox As Control = controls.Where(Function(c) c.GetType() Is GetType(ComboBox)) _
                    .OrderBy(Function(c) Math.Abs(c.Top - label.Top)).First()
                ' Wraps each path in quotes and separates them with spaces, which is how the file
                ' dialog accepts several files at once.
                nameBox.Text = String.Join(" ", files.Select(Function(f) """" & f & """"))
                CType(controls.First(Function(c) TypeOf c Is Button AndAlso c.Text = "Open"), Button).PerformClick()
            End Sub
        answer.Start()
        Click("btnAdd")

        Dim rows As DataGridViewRowCollection = Find(Of DataGridView)("playlist").Rows
        Assert.Equal(3, rows.Count)
        Assert.Equal({files(0), "00:00:03", "1080p25"}, rows(0).Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value.ToString()))
        Assert.Equal({files(1), "00:00:02", "720p50"}, rows(1).Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value.ToString()))
        ' The 25-hour clip must read "25:00:00", so the hours are not wrapped at 24.
        Assert.Equal({files(2), "25:00:00", "16p25"}, rows(2).Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value.ToString()))
    End Sub

    <Fact>
    Public Sub DoubleClickPlaysTheRowAndTheTimeFollowsAndLoops()
        Find(Of DataGridView)("playlist").Rows.Add(Media("clip1080p25.mp4"), "00:00:03", "1080p25")
        DoubleClickRow(0)
        Assert.Equal(1, PlayerStatus())
        Pump(1300)
        Assert.Equal("00:00:01", TimeText)
        ' After about 3.5 s on a 3 s clip, the status is still 1 and the position is back under
        ' 1000 ms, so playback has looped.
        Pump(2200)
        Assert.Equal(1, PlayerStatus())
        Assert.InRange(form.player.PosGet(), 0, 1000)

        Find(Of DataGridView)("playlist").Rows.Add(Media("clip25h.mkv"), "25:00:00", "16p25")
        Click("btnStop")
        DoubleClickRow(1)
        ' Seeks to 88,200,250 ms; after about 1.5 s the position is near 88,201,750 ms, which the
        ' label truncates to "24:30:01".
        form.player.PosSet(TimeSpan.FromHours(24.5).TotalMilliseconds + 250)
        Pump(1500)
        Assert.Equal("24:30:01", TimeText)
    End Sub

    <Fact>
    Public Sub PauseHoldsPlayGoesOnStopKeepsTheLabel()
        Find(Of DataGridView)("playlist").Rows.Add(Media("clip1080p25.mp4"), "00:00:03", "1080p25")
        DoubleClickRow(0)
        Pump(1200)
        Click("btnPause")
        Dim pausedAt As Double = form.player.PosGet()
        Dim shown As String = TimeText
        Assert.Equal("00:00:01", shown)
        ' While paused, both the position and the label must stay unchanged.
        Pump(1100)
        Assert.Equal(pausedAt, form.player.PosGet())
        Assert.Equal(shown, TimeText)

        Click("btnPlay")
        Pump(1100)
        ' After resuming, the position must have moved on by at least 900 ms, but not past the
        ' 3000 ms clip length.
        Assert.InRange(form.player.PosGet(), pausedAt + 900, 3000)
        Assert.Equal("00:00:02", TimeText)

        Click("btnStop")
        ' Stopping sets the status to 0, while the label keeps its last value.
        Assert.Equal(0, PlayerStatus())
        Pump(1100)
        Assert.Equal("00:00:02", TimeText)
    End Sub
End Class

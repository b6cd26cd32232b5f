'The board's jobs, against its stand-in on the cables that tests/run lays.
Public Class BoardTests
    Inherits FormTest

    Private ReadOnly BoardPort As String = Environment.GetEnvironmentVariable("SISCOPE_BOARD")
    Private ReadOnly SignalFile As String = Environment.GetEnvironmentVariable("SISCOPE_SIGNAL")

    <Fact>
    Public Sub HandshakeFindsTheBoard()
        StartOn(BoardPort)
        Assert.Contains("AD変換ボードが見つかりました。", Form.RichTextBox1.Text)
        Assert.True(Form.btnRun.Enabled)
    End Sub

    <Fact>
    Public Sub HandshakeWithNothingOnTheCable()
        ' A port with no board answering, so the handshake gets no reply and Run stays disabled.
        StartOn(Environment.GetEnvironmentVariable("SISCOPE_EMPTY"))
        Assert.Contains("AD変換ボードがありません。", Form.RichTextBox1.Text)
        Assert.False(Form.btnRun.Enabled)
    End Sub

    <Fact>
    Public Sub ChoosingAPortReconnectsAndSavesIt()
        StartOn(NoPort)
        ' Selecting the port is the only action taken; the reconnect, and the ini rewritten with
        ' the new port after the (COM番号) marker, must follow from it.
        Form.cmbCom.SelectedItem = BoardPort
        Assert.Contains("AD変換ボードが見つかりました。", Form.RichTextBox1.Text)
        Assert.True(Form.btnRun.Enabled)
        Assert.Equal({"[SIScope]", "(Ver 0.1)", "(設定ファイル)", "(COM番号)", BoardPort}, File.ReadAllLines(IniFile, Encoding.Default))
    End Sub

    <Fact>
    Public Sub RunPlotsTheSignal()
        ' 8 and 40 fall halfway between pixels; they round away from zero.
        Dim Values As Integer() = {8, 40, 2048, 4095, 0, 1000}
        File.WriteAllLines(SignalFile, Values.Select(Function(Value) Value.ToString()))
        StartOn(BoardPort)
        Form.btnRun.PerformClick()
        Assert.True(Form.btnRun.Enabled)
        Dim Plot As New Bitmap(Form.PictureBox1.Width, Form.PictureBox1.Height)
        Form.PictureBox1.DrawToBitmap(Plot, New Rectangle(0, 0, Plot.Width, Plot.Height))
        Dim Red As New List(Of Point)
        For x As Integer = 0 To Plot.Width - 1
            For y As Integer = 0 To Plot.Height - 1
                If Plot.GetPixel(x, y).ToArgb() = Color.Red.ToArgb() Then Red.Add(New Point(x, y))
            Next
        Next
        ' The six values cycle over 350 columns, x = 31 to 380, at y = 266 minus value/16: 8/16 =
        ' 0.5 rounds to 1, giving 265, and 4095/16 = 255.94 gives 10; Red was gathered column by
        ' column, so one red pixel per column matches this order.
        Dim Expected As IEnumerable(Of Point) = Enumerable.Range(1, 350).Select(
            Function(n) New Point(30 + n, 266 - Math.Round(Values((n - 1) Mod Values.Length) / 16, MidpointRounding.AwayFromZero)))
        Assert.Equal(Expected, Red)
    End Sub

    <Fact>
    Public Sub RunShowsTheBoardsNG()
        File.WriteAllText(SignalFile, "")
        StartOn(BoardPort)
        Form.btnRun.PerformClick()
        Assert.Contains("NG", Form.RichTextBox1.Text)
        ' No data come: nothing is plotted, and the redraw goes through.
        Form.PictureBox1.DrawToBitmap(New Bitmap(Form.PictureBox1.Width, Form.PictureBox1.Height), Form.PictureBox1.ClientRectangle)
    End Sub

End Class

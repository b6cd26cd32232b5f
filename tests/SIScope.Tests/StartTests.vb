''' <summary>
''' Checks startup from SIScope.ini: an unopenable port is reported and leaves Run disabled, an ini
''' that stops right after the (COM番号) marker is reported as unreadable, and widening the form
''' resizes the tab and picture to fit.
''' </summary>
Public Class StartTests
    Inherits FormTest

    <Fact>
    Public Sub StartsOnThePortOfTheIni()
        StartOn(NoPort)
        Assert.Contains(".NET Framework = ", Form.RichTextBox1.Text)
        Assert.Contains(NoPort & "を開けません。", Form.RichTextBox1.Text)
        Assert.Equal(NoPort, Form.cmbCom.Text)
        Assert.False(Form.btnRun.Enabled)
    End Sub

    <Fact>
    Public Sub IniEndingAtTheMarkerIsReported()
        Start("[SIScope]", "(COM番号)")
        Assert.Contains("SIScope.iniを読み込めません。", Form.RichTextBox1.Text)
    End Sub

    <Fact>
    Public Sub ResizeFitsTheTabAndPicture()
        StartOn(NoPort)
        Form.Width += 200
        Assert.Equal(Form.Width - 32, Form.TabControl1.Width)
        Assert.Equal(Form.TabPage1.Size, Form.PictureBox1.Size)
    End Sub

End Class

' Tests share SIScope.ini in the run's own TMPDIR, so they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'Each test starts frmMain as the program does, after writing SIScope.ini, and closes it after.
Public MustInherit Class FormTest
    Implements IDisposable

    Protected Shared ReadOnly IniFile As String = Path.GetTempPath() & "SIScope.ini"
    Protected Form As frmMain
    ' A port that no cable lays, so it never opens.
    Protected Const NoPort As String = "/dev/ttyUSB-none"

    Protected Sub Start(ByVal ParamArray IniLines As String())
        File.WriteAllLines(IniFile, IniLines, Encoding.Default)
        Form = New frmMain
        Form.Show()
    End Sub

    Protected Sub StartOn(ByVal Port As String)
        Start("[SIScope]", "(Ver 0.1)", "(設定ファイル)", "(COM番号)", Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
    End Sub

End Class

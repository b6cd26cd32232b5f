' Drives an analog-to-digital converter board over a serial port and plots the samples it returns.
' On load the form lists the ports, restores the last port from SIScope.ini in the temp folder,
' opens it and asks the board to identify itself; only a matching reply enables Run. Run triggers
' a conversion, requests the data, splits the comma-separated reply into ADDataAL and invalidates
' the picture box, whose Paint handler draws each stored value as one pixel. Choosing another port
' closes the current one, reopens it through the same handshake and rewrites the ini file. All
' serial traffic runs on the UI thread through WriteCmd and the polling reader ReadCOM.
Imports System.Text
Imports System.IO
Imports System.IO.Ports


Public Class frmMain

    Private port1 As SerialPort
    ''' <summary>
    ''' Stays False until Load has finished, so the port-change handler ignores selection changes
    ''' that Load itself causes.
    ''' </summary>
    Private FormLoad As Boolean = False
    ''' <summary>
    ''' Holds the last run's samples as unparsed strings; Paint converts them with CInt on every
    ''' repaint, not just after Run.
    ''' </summary>
    Private ADDataAL As New ArrayList

    'コントロールサイズの自動変更
    Private Sub ChangeCtrSize(ByVal sender As Object)
        ' PictureBox1 fills TabPage1 from its top-left corner, which is the origin for Paint's
        ' fixed coordinates.
        Me.TabControl1.Width = Me.Width - 32
        PictureBox1.Location = New System.Drawing.Point(0, 0)
        PictureBox1.Width = Me.TabPage1.Width
        PictureBox1.Height = Me.TabPage1.Height
    End Sub

    Private Sub Open232C()
        Try
            ' Each open builds a new port at 460800 baud, 8 data bits, no parity and one stop bit.
            port1 = New SerialPort(cmbCom.Text, 460800, Parity.None, 8, StopBits.One)
            port1.Open()
            port1.DiscardInBuffer() '受信バッファクリア
            port1.DtrEnable = True
            port1.RtsEnable = True
            Dim Cmd As String = "Who()"
            WriteCmd(port1, Cmd)
            ' The expected reply "OK:SIScope" is exactly 10 characters, so ReadCOM waits for 10
            ' bytes; if they don't arrive within its polling window it returns an empty string and
            ' the board counts as missing.
            Dim Ans As String = ReadCOM(port1, 10)
            ' The whole reply must be "OK:SIScope", bar a line terminator, or Run stays disabled.
            If Ans.TrimEnd() = "OK:SIScope" Then
                Me.RichTextBox1.AppendText("AD変換ボードが見つかりました。" & vbCrLf)
                Me.btnRun.Enabled = True
            Else
                Me.RichTextBox1.AppendText("AD変換ボードがありません。" & vbCrLf)
                Me.btnRun.Enabled = False
            End If
        Catch ex As Exception
            ' Any exception while opening or talking to the port lands here, for example an empty
            ' port name, and keeps Run disabled.
            Me.RichTextBox1.AppendText(cmbCom.Text & "を開けません。" & vbCrLf)
            Me.btnRun.Enabled = False
        End Try
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'フレームワークバージョン表示
        Dim Ver As String = System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion() '文字列
        Me.RichTextBox1.AppendText(".NET Framework = " & Ver & vbCrLf)

        'シリアルポート番号取得
        Dim ComPort As String() = System.IO.Ports.SerialPort.GetPortNames
        Me.cmbCom.Items.Clear()
        Dim PortNum As String
        For Each PortNum In ComPort
            Me.cmbCom.Items.Add(PortNum)
        Next
        If ComPort.Length > 0 Then
            Me.cmbCom.Text = ComPort(0)
        End If

        'デフォルトシリアルポート番号
        Dim Index As Integer
        Dim MemIni As New ArrayList
        Try
            ' The file is read with the system default encoding, the same encoding the port-change
            ' handler writes it with.
            If File.Exists(Path.GetTempPath() & "SIScope.ini") Then
                Dim ReadIni As TextReader
                ReadIni = My.Computer.FileSystem.OpenTextFileReader(Path.GetTempPath() & "SIScope.ini", System.Text.Encoding.Default)
                While ReadIni.Peek <> -1
                    MemIni.Add(ReadIni.ReadLine)
                End While
                ReadIni.Close()
                ' The port name is the line after the "(COM番号)" marker, which the written file
                ' puts at index 3; a marker at index 0 is ignored, and a marker on the last line
                ' makes MemIni(Index + 1) throw, so the catch reports the file as unreadable.
                Index = MemIni.IndexOf("(COM番号)")
                If Index > 0 Then
                    Me.cmbCom.Text = MemIni(Index + 1)
                End If
            End If
        Catch ex As Exception
            Me.RichTextBox1.AppendText("SIScope.iniを読み込めません。" & vbCrLf)
        End Try

        'シリアルポートオープン
        Call Me.Open232C()

        'コントロールサイズの自動変更
        Call ChangeCtrSize(sender)

        FormLoad = True 'Load完了
    End Sub

    'フォームのサイズ変更時にTabControl1をフォームに合わせて変更
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'コントロールサイズの自動変更
        Call ChangeCtrSize(sender)
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If port1 IsNot Nothing AndAlso port1.IsOpen Then
            port1.Close()
            port1.Dispose()
        End If
    End Sub

    'コマンド１バイトづつ書き込み
    Private Sub WriteCmd(ByRef port As SerialPort, ByVal Command As String)
        ' Sends one character per Write call; an empty command sends nothing.
        For i As Integer = 0 To Command.Length - 1
            port.Write(Command, i, 1)
        Next
    End Sub

    'データが届いているか確認
    Private Function ReadCOM(ByRef port As SerialPort, ByVal ExpCnt As Integer) As String
        ' One Read takes at most 5200 bytes, enough for the 1749-byte data reply the Run handler
        ' waits for.
        Dim ReadData As Byte() = New Byte(5200) {}
        Dim RecvCnt, BytesToRead As Integer
        Dim RecvMsg As String = ""

        ' Polls BytesToRead up to 11 times with a 1 ms sleep between checks; once at least ExpCnt
        ' bytes are queued it does a single Read of whatever is buffered and decodes it as
        ' Shift_JIS. If the count never reaches ExpCnt it returns the empty string without
        ' reading, leaving the bytes for the next call.
        For i As Integer = 0 To 10
            BytesToRead = port.BytesToRead
            If BytesToRead < ExpCnt Then
                Threading.Thread.Sleep(1)
            Else
                RecvCnt = port.Read(ReadData, 0, 5200)
                RecvMsg = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(ReadData, 0, RecvCnt)
                Exit For
            End If
        Next
        Return RecvMsg
    End Function

    'SIScope.exe応答判定
    Private Sub CheckAns(ByRef port As SerialPort)
        ' Waits for two bytes, enough for "OK" or "NG"; a shorter or empty reply is dropped
        ' silently, and any reply not starting with "OK", such as "NG\n", is echoed to the log.
        Dim Ans As String = ReadCOM(port, 2)
        If Ans.Length < 2 Then
            'ignore
        Else
            If (Ans.Substring(0, 1) = "O" And Ans.Substring(1, 1) = "K") = False Then
                '"OK"以外のメッセージ
                Me.RichTextBox1.AppendText(Ans & vbCrLf)
            End If
        End If
    End Sub

    'コムポート選択
    Private Sub cmbCom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCom.SelectedIndexChanged
        ' During Load, setting cmbCom.Text can raise this event; the flag keeps it from opening
        ' the port twice or rewriting the ini before Load ends.
        If FormLoad Then 'Load完了ならば
            If port1 IsNot Nothing AndAlso port1.IsOpen = True Then
                port1.Close()
                port1.Dispose()
            End If

            'シリアルポートオープン
            Call Me.Open232C()

            Try
                Dim ComNum As TextWriter
                ' Overwrites the file with the marker line "(COM番号)" followed by the port name,
                ' the layout the Load handler searches for.
                ComNum = My.Computer.FileSystem.OpenTextFileWriter(Path.GetTempPath() & "SIScope.ini", False, System.Text.Encoding.Default)
                ComNum.WriteLine("[SIScope]")
                ComNum.WriteLine("(Ver 0.1)")
                ComNum.WriteLine("(設定ファイル)")
                ComNum.WriteLine("(COM番号)")
                ComNum.WriteLine(Me.cmbCom.Text)
                ComNum.Close()
            Catch ex As Exception
                Me.RichTextBox1.AppendText("設定ファイルを保存できません。" & vbCrLf)
            End Try
        End If
    End Sub

    'AD変換データ受信
    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        btnRun.Enabled = False
        ADDataAL.Clear()

        '選択されたAD変換前のデータ数
        Dim WriteSize As Integer = 350
        ' D4 pads the count to four digits, so 350 is sent as "ADC(0350)".
        Dim Cmd As String = "ADC(" & WriteSize.ToString("D4") & ")"
        'eg.ADC(1234)
        '   AD変換のトリガをかける。
        '   戻り値＝"OK\n" 失敗＝"NG\n"
        WriteCmd(port1, Cmd)
        ' CheckAns only logs a non-OK reply; the data request below is sent whatever the answer
        ' was.
        CheckAns(port1)

        'AD変換データ⇒ポート
        Cmd = "ReadData()"
        'eg.ReadData()
        '   AD変換後のデータを読み出し開始する。
        WriteCmd(port1, Cmd)

        'AD変換データアレーに蓄積
        Dim RecvData As String = ReadCOM(port1, WriteSize * 5 - 1)
        'eg."2002,342,4665,...,353,0329"
        Dim MsgData() As String = RecvData.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
        ' The wait target of 350*5-1 = 1749 bytes fits 350 four-character values and 349 commas.
        ' An empty reply, when the data don't come in time, gives no entries.
        For i As Integer = 0 To MsgData.Length - 1
            ADDataAL.Add(MsgData(i))
        Next
        btnRun.Enabled = True

        'ペイント
        Me.PictureBox1.Invalidate()
    End Sub

    'トリガ待ち波形描画
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' SampNum starts at 1, so sample n is drawn at x = 30 + n and 350 samples end at x = 380,
        ' the right end of the axes.
        Dim SampNum As Integer = 1
        Dim ADValY As Integer
        Dim ADData As String
        Dim DrawFont As Font = New Font("MSゴシック", 8)
        Dim DrawBrush As SolidBrush = New SolidBrush(Color.Black)
        e.Graphics.Clear(Color.White)
        e.Graphics.ResetTransform()

        'ベース描画
        e.Graphics.DrawLine(Pens.Gray, 30, 10, 30, 266)    'Y
        ' With the scaling below, a value of 2048 lands on this 0 V line (266 - 2048/16 = 138), 0
        ' lands at 266 and 4095 rounds to 256 and lands at 10, the two ends of the Y axis.
        e.Graphics.DrawLine(Pens.Gray, 30, 138, 380, 138)    'X
        e.Graphics.DrawString("0V", DrawFont, DrawBrush, 9, 134)
        e.Graphics.DrawLine(Pens.Aqua, 30, 60, 380, 60)
        e.Graphics.DrawString("5V", DrawFont, DrawBrush, 9, 56)
        e.Graphics.DrawLine(Pens.Aqua, 30, 216, 380, 216)
        e.Graphics.DrawString("-5V", DrawFont, DrawBrush, 5, 212)

        'データポイント表示
        For Each ADData In ADDataAL
            ' Values are divided by 16 and rounded half away from zero, so 24 gives 1.5, rounds to
            ' 2 and plots at y 264; a non-numeric entry makes CInt throw inside Paint.
            ADValY = 266 - Math.Round(CInt(ADData) / 16, 0, MidpointRounding.AwayFromZero)
            e.Graphics.FillRectangle(Brushes.Red, 30 + SampNum, ADValY, 1, 1)
            SampNum += 1
        Next
        DrawFont.Dispose()
        DrawBrush.Dispose()
    End Sub

End Class

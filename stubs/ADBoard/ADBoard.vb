' Stand-in for the A/D converter board, a device these machines lack. It sits on the far end of
' a virtual serial cable (socat) and answers SIScope's commands; its analog input is a signal
' file of raw 12-bit values, one a line, read anew at each ADC.
' Usage: mono ADBoard.exe <its end of the cable> <signal file>
Module ADBoard

    Private Samples As New List(Of String)

    Sub Main(ByVal args As String())
        Dim Input As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim Output As New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        ' SIScope waits only about 11 ms for a reply, less than the JIT may take to compile the
        ' first answer to each command: each is answered once beforehand, to nobody.
        For Each Warm As String In {"Who()", "ADC(0001)", "ReadData()"}
            Send(Output, Answer(Warm, args(1)), 0)
        Next
        Samples.Clear()
        Dim Cmd As New StringBuilder
        Dim b As Integer = Input.ReadByte()
        While b <> -1
            Cmd.Append(ChrW(b))
            ' A command ends at ')'; its reply goes out at once, in one write.
            If b = AscW(")") Then
                Dim Reply As String = Answer(Cmd.ToString(), args(1))
                Send(Output, Reply, Reply.Length)
                Cmd.Clear()
            End If
            b = Input.ReadByte()
        End While
    End Sub

    Private Sub Send(ByVal Output As FileStream, ByVal Reply As String, ByVal Count As Integer)
        Output.Write(Encoding.ASCII.GetBytes(Reply), 0, Count)
        Output.Flush()
    End Sub

    Private Function Answer(ByVal Cmd As String, ByVal SignalFile As String) As String
        If Cmd = "Who()" Then Return "OK:SIScope" & vbLf
        If Cmd = "ReadData()" Then Return String.Join(",", Samples)
        If Not Cmd.StartsWith("ADC(") Then Return "NG" & vbLf
        'ADC(nnnn): nnnn samples from the start of the signal, cycling where it is shorter
        Samples.Clear()
        Dim Count As Integer
        Dim Values As String() = File.ReadAllLines(SignalFile).Where(Function(Line) Line.Trim() <> "").ToArray()
        If Not Integer.TryParse(Cmd.Substring(4, Cmd.Length - 5), Count) OrElse Values.Length = 0 Then Return "NG" & vbLf
        For i As Integer = 0 To Count - 1
            Samples.Add(CInt(Values(i Mod Values.Length)).ToString("D4"))
        Next
        Return "OK" & vbLf
    End Function

End Module

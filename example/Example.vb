' Example.exe WAVFILE SMTPHOST FROM TO: plays WAVFILE as an alarm, then mails the alarm to TO.
Module Example
    Function Main(ByVal args As String()) As Integer
        If args.Length <> 4 Then
            Console.WriteLine("usage: Example.exe WAVFILE SMTPHOST FROM TO")
            Return 2
        End If
        Dim wavFile As String = args(0)
        Call New TEMPer1W.PlaySound().playby(wavFile)
        Dim sent As Boolean = TEMPer1W.SendEmail.sendEmial(args(1), args(2), args(2), "",
            "Temperature alarm: " + wavFile, "<p>Temperature alarm, sound file <b>" + wavFile + "</b>.</p>", args(3))
        Console.WriteLine("sendEmial returned " + sent.ToString())
        Return 0
    End Function
End Module

Imports System.Diagnostics
Imports System.IO
Imports TEMPer1W
Imports Xunit

' Needs sox and stubs/libwinmm.so on LD_LIBRARY_PATH. ALSA's file plugin is made the sound
' device, so what is played lands in a file. One class: both tests set the same device.
Public Class PlaySoundTests
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly device As String = Path.Combine(dir, "device.wav")

    Public Sub New()
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable("AUDIODRIVER", "alsa")
        Environment.SetEnvironmentVariable("AUDIODEV", "file:'" + device + "',wav")
    End Sub

    Private Shared Function Sox(ByVal command As String, ByVal arguments As String) As String
        Dim info As New ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
            Return output.Trim()
        End Using
    End Function

    <Fact>
    Public Sub PlaysTheWholeFileBeforeReturning()
        Dim tone As String = Path.Combine(dir, "tone.wav")
        Sox("sox", "-n -r 8000 -c 1 """ + tone + """ synth 0.5 sine 440")

        Call New PlaySound().playby(tone)

        Dim played As Double = Double.Parse(Sox("soxi", "-D """ + device + """"), Globalization.CultureInfo.InvariantCulture)
        Assert.InRange(played, 0.5, 0.6)
    End Sub

    <Fact>
    Public Sub MissingFilePrintsAMessageAndPlaysNothing()
        Dim missing As String = Path.Combine(dir, "missing.wav")
        Dim saved As TextWriter = Console.Out
        Dim printed As New StringWriter()
        Console.SetOut(printed)
        Try
            Call New PlaySound().playby(missing)
        Finally
            Console.SetOut(saved)
        End Try

        Assert.Equal("file " + missing + "is not exists" + Environment.NewLine, printed.ToString())
        Assert.False(File.Exists(device))
    End Sub
End Class

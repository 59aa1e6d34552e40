Imports System.Diagnostics
Imports System.IO
Imports TEMPer1W
Imports Xunit

' Needs sox and stubs/libwinmm.so on LD_LIBRARY_PATH. ALSA's file plugin is made the sound
' device, so what is played lands in a file. One class: both tests set the same device.
Public Class PlaySoundTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly device As String = Path.Combine(dir, "device.wav")

    Public Sub New()
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable("AUDIODRIVER", "alsa")
        Environment.SetEnvironmentVariable("AUDIODEV", "file:'" + device + "',wav")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    Private Shared Sub Sox(ByVal arguments As String)
        Using p As Process = Process.Start(New ProcessStartInfo("sox", arguments) With {.UseShellExecute = False})
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub PlaysTheWholeFileBeforeReturning()
        Dim tone As String = Path.Combine(dir, "tone.wav")
        Sox("-n -r 8000 -c 1 """ + tone + """ synth 0.5 sine 440")

        Call New PlaySound().playby(tone)

        ' Read at once: the device file is whole only if playby waited for the sound to end.
        Dim toneLength As Long = New FileInfo(tone).Length
        Assert.InRange(New FileInfo(device).Length, toneLength, toneLength * 11 \ 10)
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

' Plays a sound file through the Windows winmm PlaySound call when the file exists, and otherwise
' only writes a console message.
Imports System.Runtime.InteropServices
Public Class PlaySound
    Private Declare Auto Function PlaySound _
    Lib "winmm.dll" ( _
    ByVal lpszSoundName As String, _
                ByVal hModule As Integer, _
                ByVal dwFlags As Integer) As Integer
    Private Const SND_FILENAME As Integer = &H20000
    Private Const SND_ALIAS As Integer = &H10000
    Private Const SND_SYNC As Integer = &H0

    Public Sub playby(ByVal fileName As String)
        If System.IO.File.Exists(fileName) Then
            ' With only SND_FILENAME set and no async flag, playback is synchronous, so this
            ' blocks until the sound finishes.
            Call PlaySound(fileName, 0, SND_FILENAME)
        Else
            Console.WriteLine("file " + fileName + "is not exists")
        End If

    End Sub
End Class

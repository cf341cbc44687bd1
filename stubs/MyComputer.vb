' Stand-in for one member of Visual Basic's run-time library, compiled in only off Windows:
' My.Computer.Audio.Play. Mono's Play returns even when the file is missing and then fails on a
' thread-pool thread, which ends the program; this one throws FileNotFoundException at the call,
' as the runtime on .NET does, and else hands on to the runtime's Play.
Namespace My
    Partial Friend Class MyComputer
        Private ReadOnly m_Audio As New CheckedAudio

        Public Shadows ReadOnly Property Audio() As CheckedAudio
            Get
                Return m_Audio
            End Get
        End Property
    End Class

    Friend Class CheckedAudio
        Inherits Microsoft.VisualBasic.Devices.Audio

        Public Shadows Sub Play(ByVal location As String, ByVal playMode As AudioPlayMode)
            If Not System.IO.File.Exists(location) Then Throw New System.IO.FileNotFoundException(Nothing, location)
            MyBase.Play(location, playMode)
        End Sub
    End Class
End Namespace

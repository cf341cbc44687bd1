' Polls a server-info web page, shows the player count and maximum in Label1, and plays a sound
' when the count rises. Timer1 counts TimeToRefresh2 down on each tick and writes the remainder
' into the title bar. At zero it calls WebDataAuswerten and restarts the countdown from
' TimeToRefresh. Form load and LinkLabel1 trigger the same fetch directly. SpielersVorher carries
' the last parsed count between fetches. The window position is read from the current user's
' registry at load and written back when the form closes.
Option Explicit On
Public Class Form1

    Public TimeToRefresh As Integer = 30
    ''' <summary>
    ''' This is copied once at construction, so the first countdown also starts at 30; later resets
    ''' happen in the Timer1 tick.
    ''' </summary>
    Public TimeToRefresh2 As Integer = TimeToRefresh
    Public SpielersVorher As Integer

    Private Sub WebDataAuswerten()
        ' This holds either the page text or one of the negative codes from mdlWeb.GetWebData,
        ' which are matched below.
        Dim DasZeug As String = mdlWeb.GetWebData

        Select Case DasZeug
            Case "-4"
                Label1.Text = GimmeTime() + "ERR: Das sollte nicht sein!"
            Case "-3"
                Label1.Text = GimmeTime() + "ERR: Kein Netzwerk (=kein Internet)!"
            Case "-2"
                Label1.Text = GimmeTime() + "ERR: Auswerten der Daten gescheitert!"
            Case "-1"
                Label1.Text = GimmeTime() + "ERR: Server antwortet nicht!"
            Case Else
                Try
                    ' The count is the text between the span marker and the next closing span tag. The
                    ' maximum is cut out the same way. A page without them (an error or maintenance page) is
                    ' shown like the -2 code, and the previous count is kept.
                    Dim spiecache() As String = Strings.Split(DasZeug, "<span id=""HTML_num_players"">", , CompareMethod.Text)
                    spiecache = Strings.Split(spiecache(1), "</span>", , CompareMethod.Text)
                    Dim maxcache() As String = Strings.Split(DasZeug, "<span id=""HTML_max_players"">", , CompareMethod.Text)
                    maxcache = Strings.Split(maxcache(1), "</span>", , CompareMethod.Text)
                    Label1.Text = GimmeTime() + "Spieler: " + spiecache(0) + " von " + maxcache(0)

                    'Neuer geht rein?
                    If spiecache(0) > SpielersVorher Then
                        Try
                            ' A missing or unplayable file throws and is reported in a message
                            ' box, and the count is still stored afterwards.
                            My.Computer.Audio.Play("sound.wav", AudioPlayMode.Background)
                        Catch ex As Exception
                            MessageBox.Show("Neuer Spieler gejoint, aber 'sound.wav' fehlt!", "Neuer Spieler", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Try
                    End If
                    SpielersVorher = spiecache(0)
                Catch
                    Label1.Text = GimmeTime() + "ERR: Auswerten der Daten gescheitert!"
                End Try
        End Select
    End Sub

    Private Function GimmeTime() As String
        ' Every status line gets this prefix, with the current time in the system's long time
        ' format.
        Return "[" + FormatDateTime(DateTime.Now, DateFormat.LongTime) + "] "
    End Function
    Private Function SecToTime(ByVal Seconds As Long) As String
        ' Hours, minutes and seconds are each zero-padded, so 30 gives 00:00:30; whole days are
        ' dropped because only span.Hours is used.
        Dim span As TimeSpan = TimeSpan.FromSeconds(Seconds)
        Return ([String].Concat(Format(span.Hours, "00"), ":", Format(span.Minutes, "00"), ":", Format(span.Seconds, "00")))
    End Function

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        WebDataAuswerten()
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Try
            ' The game's join URI is handed to the shell, and Process.Start throws when no handler
            ' is registered for the gt scheme.
            Process.Start("gt://joinGame:game=et&ip=203.0.113.153&port=27960")
        Catch ex As Exception
            MessageBox.Show("Server konnte nicht gejoint werden, da dass Protokoll 'gt://' im System nicht registriert ist!", "gt://", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' With TimeToRefresh at 30, the ticks show 29 down to 0, and the tick after the one
        ' showing 0 fetches and resets, so one cycle spans 31 ticks.
        If TimeToRefresh2 = 0 Then
            Me.Text = "TalviTo (Update: NOW)"
            WebDataAuswerten()
            TimeToRefresh2 = TimeToRefresh
        Else
            TimeToRefresh2 -= 1
            Me.Text = "TalviTo (Update: " + SecToTime(TimeToRefresh2) + ")"
        End If
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Dim regLocKey As Microsoft.Win32.RegistryKey
            ' CreateSubKey opens the key or creates it, and the positions are stored as strings.
            ' Any failure is swallowed, so it does not stop the form from closing.
            regLocKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\TalviTo")
            regLocKey.SetValue("QUAVIVIOTop", CStr(Me.Top), Microsoft.Win32.RegistryValueKind.String)
            regLocKey.SetValue("QUAVIVIOLeft", CStr(Me.Left), Microsoft.Win32.RegistryValueKind.String)
            regLocKey.Close()
        Catch
        End Try
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim objRegistryKey As Microsoft.Win32.RegistryKey
            ' OpenSubKey gives Nothing when the key is absent, as on the first run, and the
            ' resulting exception is swallowed, so the designer position remains. If the key
            ' exists but lacks a value, that value falls back to 250, and stored strings convert
            ' implicitly to integers.
            objRegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\TalviTo")
            Me.Top = objRegistryKey.GetValue("QUAVIVIOTop", 250)
            Me.Left = objRegistryKey.GetValue("QUAVIVIOLeft", 250)
            objRegistryKey.Close()
        Catch
        End Try
        ' The first fetch runs at load, so the label is filled before the first countdown ends.
        WebDataAuswerten()
    End Sub
End Class

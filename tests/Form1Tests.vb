Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The tests share the registry key, the environment and the working directory.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs the stand-in site of stubs/GameTracker on port 8127, with its players.txt in a folder of its own.
Public Class Site
    Implements IDisposable
    ''' <summary>
    ''' The port matches the argument given to GameTracker.exe below, and the constructor of
    ''' Form1Tests points TALVITO_URL at this root.
    ''' </summary>
    Public Const Root As String = "http://127.0.0.1:8127"
    ''' <summary>
    ''' This is the server's working directory, so players.txt written here is what it reads on each
    ''' request; the join test also makes it the current directory and expects no sound.wav in it.
    ''' </summary>
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "TalviTo.Tests")
    Private ReadOnly Server As Process

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        ' The quoted path keeps a base directory with spaces intact for mono.
        Server = Process.Start(New ProcessStartInfo("mono", """" + IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GameTracker.exe") + """ 8127") With
                               {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = Folder})
        ' The server prints its first line only after listener.Start, so waiting for that line
        ' means later requests find it listening.
        Server.StandardOutput.ReadLine()
    End Sub

    ''' <summary>
    ''' This overwrites the file, and the server rereads it on every request, so the next fetch sees
    ''' the new count.
    ''' </summary>
    Public Sub Players(ByVal line As String)
        IO.File.WriteAllText(IO.Path.Combine(Folder, "players.txt"), line)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server loops forever, so it has to be killed.
        Server.Kill()
    End Sub
End Class

Public Class Form1Tests
    Implements IClassFixture(Of Site)
    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
        ' The Site fixture is shared across the tests, so each test first resets the count to 3 of
        ' 12.
        site.Players("3 12")
        Environment.SetEnvironmentVariable("TALVITO_URL", Site.Root)
        ' The join test moves the current directory to Folder, so it is set back here before every
        ' test.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
    End Sub

    ' Calls one of Form1's own handlers, as its events do.
    Private Shared Sub Run(form As Form1, name As String)
        Dim handler = GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Handlers that take parameters get the form as sender and Nothing for the event
        ' arguments; parameterless handlers get no arguments.
        handler.Invoke(form, If(handler.GetParameters().Length = 0, Nothing, New Object() {form, Nothing}))
    End Sub

    ' Runs the handler and returns "caption: text" of the message box it showed, closed at once, or Nothing.
    Private Shared Function Dialog(form As Form1, name As String) As String
        Dim shown As String = Nothing
        ' A WinForms timer ticks on the message loop, which a modal box keeps pumping, so the tick
        ' fires while Run is blocked. If no box appears, Run returns and the timer is disposed
        ' before it ticks, and shown stays Nothing.
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms
                        If box IsNot form Then
                            ' This reads the text from the box form's private field msgbox_text
                            ' and closes only the first extra form it finds.
                            shown = box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                            box.Close()
                            Exit For
                        End If
                    Next
                End Sub
            closer.Start()
            Run(form, name)
        End Using
        Return shown
    End Function

    Private Shared Function Label1(ByVal form As Form1) As String
        Return form.Controls("Label1").Text
    End Function

    <Fact>
    Public Sub LoadAndUpdateShowThePlayersOnTheSite()
        Using form As New Form1
            form.Show()
            ' Show raises Load, which is expected to fetch the count at once.
            Assert.Matches("^\[\d\d:\d\d:\d\d\] Spieler: 3 von 12$", Label1(form))
            Site.Players("4 12")
            Run(form, "LinkLabel1_LinkClicked")
            Assert.EndsWith("] Spieler: 4 von 12", Label1(form))
        End Using
    End Sub

    <Fact>
    Public Sub ASiteThatDoesNotAnswerOrShowsNoCountIsShownAsAnError()
        Site.Players("Wartung")
        Using form As New Form1
            Run(form, "LinkLabel1_LinkClicked")
            ' The "Wartung" page has no count spans to parse.
            Assert.EndsWith("] ERR: Auswerten der Daten gescheitert!", Label1(form))
            ' Nothing listens on port 1, so the request gets no answer.
            Environment.SetEnvironmentVariable("TALVITO_URL", "http://127.0.0.1:1")
            Run(form, "LinkLabel1_LinkClicked")
            Assert.EndsWith("] ERR: Server antwortet nicht!", Label1(form))
        End Using
    End Sub

    <Fact>
    Public Sub TheTitleCountsDownAndFetchesAtZero()
        Using form As New Form1
            form.TimeToRefresh2 = 3726
            Run(form, "Timer1_Tick")
            ' 3726 minus one tick is 3725 s, which is 1 h 2 min 5 s.
            Assert.Equal("TalviTo (Update: 01:02:05)", form.Text)
            form.TimeToRefresh = 45
            form.TimeToRefresh2 = 0
            Run(form, "Timer1_Tick")
            Assert.Equal("TalviTo (Update: NOW)", form.Text)
            Assert.EndsWith("] Spieler: 3 von 12", Label1(form))
            ' At zero the form fetches and reloads the countdown from TimeToRefresh.
            Assert.Equal(45, form.TimeToRefresh2)
        End Using
    End Sub

    <Fact>
    Public Sub AJoinPlaysSoundWavOrSaysThatItIsMissing()
        Using form As New Form1
            ' The first fetch only records 3 as the baseline, with no dialog.
            Assert.Null(Dialog(form, "WebDataAuswerten"))
            Assert.Equal(3, form.SpielersVorher)
            Environment.CurrentDirectory = Site.Folder
            Site.Players("5 12")
            Assert.Equal("Neuer Spieler: Neuer Spieler gejoint, aber 'sound.wav' fehlt!", Dialog(form, "WebDataAuswerten"))
            ' An unchanged 5 shows nothing, and the drop to 2 below also shows nothing but still
            ' updates the baseline.
            Assert.Null(Dialog(form, "WebDataAuswerten"))
            Site.Players("2 12")
            Assert.Null(Dialog(form, "WebDataAuswerten"))
            Assert.Equal(2, form.SpielersVorher)
        End Using
    End Sub

    <Fact>
    Public Sub ThePositionIsSavedOnCloseAndTakenOnLoad()
        Using form As New Form1
            form.Show()
            form.Top = 123
            form.Left = 45
            form.Close()
        End Using
        Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\TalviTo")
            Assert.Equal("123", key.GetValue("QUAVIVIOTop"))
            Assert.Equal("45", key.GetValue("QUAVIVIOLeft"))
        End Using
        Using form As New Form1
            form.Show()
            Assert.Equal(123, form.Top)
            Assert.Equal(45, form.Left)
        End Using
    End Sub

    <Fact>
    Public Sub JoinServerSaysThatGtIsNotRegistered()
        Using form As New Form1
            Assert.Equal("gt://: Server konnte nicht gejoint werden, da dass Protokoll 'gt://' im System nicht registriert ist!",
                         Dialog(form, "LinkLabel2_LinkClicked"))
        End Using
    End Sub
End Class

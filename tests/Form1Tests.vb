Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The tests share the registry key, the environment and the working directory.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests

    ' Calls one of Form1's own handlers, as its events do.
    Private Shared Sub Run(form As Form1, name As String)
        Dim handler = GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        handler.Invoke(form, If(handler.GetParameters().Length = 0, Nothing, New Object() {form, Nothing}))
    End Sub

    ' Runs the handler and returns "caption: text" of the message box it showed, closed at once, or Nothing.
    Private Shared Function Dialog(form As Form1, name As String) As String
        Dim shown As String = Nothing
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms
                        If box IsNot form Then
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

    <Fact>
    Public Sub JoinServerSaysThatGtIsNotRegistered()
        Using form As New Form1
            Assert.Equal("gt://: Server konnte nicht gejoint werden, da dass Protokoll 'gt://' im System nicht registriert ist!",
                         Dialog(form, "LinkLabel2_LinkClicked"))
        End Using
    End Sub
End Class

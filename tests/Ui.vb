Imports System.Configuration
Imports System.Reflection

' Helpers that drive frmMain the way a user does.
Module Ui
    ' Clicks the button and answers every modal window it opens: a message box is closed and its
    ' text returned; any other window is handed to answer.
    Function Click(button As Button, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim main = button.FindForm()
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                        If f Is main OrElse Not f.Visible Then Continue For
                        Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text Is Nothing Then
                            answer(f)
                        Else
                            messages.Add(CStr(text.GetValue(f)))
                            f.Close()
                        End If
                    Next
                End Sub
            timer.Start()
            button.PerformClick()
        End Using
        Return messages
    End Function

    ' Shows a new frmMain, fills its boxes and presses 変換開始; messages gets what the message
    ' boxes said.
    Function Convert(input As String, Optional marks As String = "*,E,L", Optional ByRef messages As List(Of String) = Nothing) As frmMain
        Dim form As New frmMain()
        form.Show()
        form.txtFileName.Text = input
        form.txtQslMark.Text = marks
        messages = Click(form.btnStart)
        Return form
    End Function

    ' Writes a HamLog CSV export into a new folder and returns its path.
    Function WriteInput(ParamArray lines As String()) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, "hamlog.csv")
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    Sub SaveAppSetting(key As String, value As String)
        Dim conf = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        conf.AppSettings.Settings.Remove(key)
        conf.AppSettings.Settings.Add(key, value)
        conf.Save()
        NextStart()
    End Sub

    ' A new start of the program reads the config file anew. Within one process Mono keeps the
    ' settings it read first, and RefreshSection does not drop them, so the cache is dropped here.
    Sub NextStart()
        Dim system = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        system.GetType().GetField("cfg", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(system, Nothing)
    End Sub
End Module

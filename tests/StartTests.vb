Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

Public Class StartTests
    <Fact>
    Public Sub StartOpensMainFormWithSavedFileNameAndDefaultMarks()
        SaveAppSetting("InFileName", "/data/hamlog.csv")
        ' An empty saved mark must give way to the default *,E,L.
        SaveAppSetting("QslMark", "")
        ' Builds the generated My.MyApplication by reflection and calls OnCreateMainForm, as a
        ' real start would, so the form loads from the settings just saved.
        Dim appType = GetType(frmMain).Assembly.GetType("HL_WW10k.My.MyApplication")
        Dim app = CType(Activator.CreateInstance(appType, True), WindowsFormsApplicationBase)
        appType.GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Dim form = CType(app.ApplicationContext.MainForm, frmMain)

        form.Show()
        Assert.True(form.Visible)
        ' All eleven controls must be present and shown, and the explorer button must carry its
        ' image.
        Assert.Equal(11, form.Controls.Count)
        Assert.True(form.Controls.Cast(Of Control)().All(Function(c) c.Visible))
        Assert.NotNull(form.btnExplorer.Image)
        Assert.Equal("/data/hamlog.csv", form.txtFileName.Text)
        Assert.Equal("*,E,L", form.txtQslMark.Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub OpenFilePutsChosenFileIntoFileBox()
        Dim input = WriteInput("")
        Using form As New frmMain()
            form.Show()
            ' The open-file dialog is modal, so Click answers it from a timer: the path is typed
            ' into the editable file-name box and the dialog's accept button is pressed.
            Click(form.btnOpenFile,
                  Sub(dialog)
                      dialog.Controls.OfType(Of ComboBox)().Single(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = input
                      CType(dialog.AcceptButton, Button).PerformClick()
                  End Sub)
            Assert.Equal(input, form.txtFileName.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesMainForm()
        Dim form As New frmMain()
        form.Show()
        form.btnExit.PerformClick()
        ' DoEvents lets pending window messages run before disposal is checked.
        Application.DoEvents()
        Assert.True(form.IsDisposed)
    End Sub
End Class

Public Class PickerTests

    ''' <summary>Types the path into the open file dialog's name box and presses Open or Save.</summary>
    Private Shared Sub Choose(path As String)
        WhenDialogOpens(
            Sub(dialog)
                Find(Of ComboBox)(dialog, Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                CType(dialog.AcceptButton, Button).PerformClick()
            End Sub)
    End Sub

    <Theory>
    <InlineData("NetlistInSelectButton", "amp.net", "Successfully Found Input Netlist")>
    <InlineData("SelectSchematicButton", "amp.sch", "Successfully Found Input Schematic")>
    <InlineData("OutFileButton", "new.cir", "Successfully Opened Output File")>
    Public Sub PickerShowsTheChosenPathInBlack(buttonName As String, fileName As String, message As String)
        Dim folder As String = NewFolder()
        File.WriteAllText(Path.Combine(folder, "amp.net"), "")
        File.WriteAllText(Path.Combine(folder, "amp.sch"), "")
        ' Mono's dialog opens in the folder it last used, or else on the Desktop, and refuses a choice
        ' while that folder is missing; the test's own folder stands in for the Desktop.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", folder)
        RunIn(folder,
            Sub()
                Using form As New Form1()
                    form.Show()
                    Dim button As Button = CType(form.Controls(buttonName), Button)
                    Choose(Path.Combine(folder, fileName))
                    button.PerformClick()
                    Answered()
                    Assert.Equal(Path.Combine(folder, fileName), button.Text)
                    Assert.Equal(Color.Black, button.ForeColor)
                    Assert.Equal(message & vbCrLf, form.MessagesRichTextBox.Text)
                End Using
            End Sub)
        Assert.True(File.Exists(Path.Combine(folder, fileName)))
    End Sub

End Class

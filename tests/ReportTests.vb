''' <summary>
''' Checks Form1's two report buttons, each of which opens a NodeForm holding a file's text:
''' NodeTran.txt from the current folder, or the output netlist named by OutFileButton. Each button
''' is clicked once before its file exists, giving an empty box, and once after the file is written.
''' </summary>
Public Class ReportTests

    <Theory>
    <InlineData("NodeReportButton", "NodeTran.txt", "Node Mapping")>
    <InlineData("NetlistReportButton", "amp.cir", "Spice Netlist")>
    Public Sub ReportShowsItsFileAndIsEmptyWithoutIt(buttonName As String, fileName As String, title As String)
        Dim folder As String = NewFolder()
        RunIn(folder,
            Sub()
                Using form As New Form1()
                    form.Show()
                    form.OutFileButton.Text = Path.Combine(folder, "amp.cir")
                    Dim button As Button = CType(form.Controls(buttonName), Button)
                    button.PerformClick()
                    ' Single requires exactly one open NodeForm, and disposing it here keeps the
                    ' second lookup from finding two.
                    Using shown As NodeForm = Application.OpenForms.OfType(Of NodeForm)().Single()
                        Assert.Equal("", shown.NodeRichTextBox.Text)
                    End Using
                    File.WriteAllText(Path.Combine(folder, fileName), "GND     ---->     0")
                    button.PerformClick()
                    Using shown As NodeForm = Application.OpenForms.OfType(Of NodeForm)().Single()
                        Assert.Equal(title, shown.Text)
                        Assert.Equal("GND     ---->     0", shown.NodeRichTextBox.Text)
                    End Using
                End Using
            End Sub)
    End Sub

End Class

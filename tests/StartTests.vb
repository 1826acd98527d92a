''' <summary>
''' Checks that showing Form1 restores its path buttons from cardamom.ini in the current folder.
''' Each line there holds a three-letter key, a space and a value, and lines that give no usable
''' value leave their buttons with the red starting text.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub LoadRestoresThePathsSavedInCardamomIni()
        Dim folder As String = NewFolder()
        Dim netlist As String = Path.Combine(folder, "amp.net")
        File.WriteAllText(netlist, "")
        ' The NET file exists, while SCH names a missing file; MOD is padded with spaces; SCK and
        ' OUT carry no value.
        File.WriteAllLines(Path.Combine(folder, "cardamom.ini"), {
            "NET " & netlist,
            "SCH " & Path.Combine(folder, "missing.sch"),
            "MOD  C:\Models ",
            "SCK",
            "OUT "})
        RunIn(folder,
            Sub()
                Using form As New Form1()
                    form.Show()
                    Assert.Equal(netlist, form.NetlistInSelectButton.Text)
                    Assert.Equal(Color.Black, form.NetlistInSelectButton.ForeColor)
                    ' A missing file keeps the old text, but the button still turns black.
                    Assert.Equal("Select Input Circad Schematic", form.SelectSchematicButton.Text)
                    Assert.Equal(Color.Black, form.SelectSchematicButton.ForeColor)
                    ' The padded MOD value comes back trimmed.
                    Assert.Equal("C:\Models", form.ModelPathButton.Text)
                    ' Lines of four characters or fewer are skipped.
                    Assert.Equal("\Include", form.SubcktPathButton.Text)
                    Assert.Equal(Color.Red, form.SubcktPathButton.ForeColor)
                    Assert.Equal(Color.Red, form.OutFileButton.ForeColor)
                End Using
            End Sub)
    End Sub

End Class

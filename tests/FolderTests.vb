Public Class FolderTests

    <Theory>
    <InlineData("ModelPathButton", "Models")>
    <InlineData("SubcktPathButton", "Include")>
    Public Sub FolderButtonShowsTheSelectedFolderInBlack(buttonName As String, subfolder As String)
        Dim folder As String = NewFolderWithDrive()
        RunIn(folder,
            Sub()
                Using form As New Form1()
                    form.Show()
                    Dim button As Button = CType(form.Controls(buttonName), Button)
                    WhenDialogOpens(
                        Sub(dialog)
                            Dim picker As FolderSelect = CType(dialog, FolderSelect)
                            Dim drive As TreeNode = picker.TreeView1.Nodes(0)
                            picker.TreeView1.SelectedNode = drive.Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = subfolder)
                            picker.btnSelect.PerformClick()
                        End Sub)
                    button.PerformClick()
                    Answered()
                    Assert.Equal(New DirectoryInfo(Path.Combine(folder, "C:", subfolder)).FullName, New DirectoryInfo(button.Text).FullName)
                    Assert.Equal(Color.Black, button.ForeColor)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelLeavesTheFolderButtonAsItWas()
        RunIn(NewFolderWithDrive(),
            Sub()
                Using form As New Form1()
                    form.Show()
                    WhenDialogOpens(Sub(dialog) CType(dialog, FolderSelect).btnCancel.PerformClick())
                    form.ModelPathButton.PerformClick()
                    Answered()
                    Assert.Equal("\Models", form.ModelPathButton.Text)
                    Assert.Equal(Color.Red, form.ModelPathButton.ForeColor)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub HiddenFolderIsListedOnlyWithShowHiddenDirectory()
        Dim folder As String = NewFolderWithDrive()
        Directory.CreateDirectory(Path.Combine(folder, "C:", ".cache"))
        RunIn(folder,
            Sub()
                For Each showHidden As Boolean In {False, True}
                    Using picker As New FolderSelect() With {.ShowHiddenDirectory = showHidden}
                        picker.Show()
                        Dim listed As String() = picker.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(node) node.Text).ToArray()
                        Assert.Contains("Models", listed)
                        Assert.Equal(showHidden, listed.Contains(".cache"))
                    End Using
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub InitialDirectoryKeepsItsValueForAMissingPath()
        Dim folder As String = NewFolder()
        Using picker As New FolderSelect()
            picker.InitialDirectory = folder
            picker.InitialDirectory = Path.Combine(folder, "missing")
            Assert.Equal(folder, picker.InitialDirectory)
        End Using
    End Sub

End Class

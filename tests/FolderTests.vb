''' <summary>
''' Exercises the FolderSelect folder picker, both through Form1's model and subcircuit path buttons
''' and on its own, over a fresh temporary folder that NewFolderWithDrive fills with a C: directory.
''' Each windowed test runs inside RunIn, which makes that folder current on an STA thread. A dialog
''' answer is queued with WhenDialogOpens before the click that opens the modal picker, and Answered
''' afterwards rethrows any failure raised inside that answer.
''' </summary>
Public Class FolderTests

    <Theory>
    <InlineData("ModelPathButton", "Models")>
    <InlineData("SubcktPathButton", "Include")>
    Public Sub FolderButtonShowsTheSelectedFolderInBlack(buttonName As String, subfolder As String)
        ' The picker's first root node stands for the C: directory, as the expected path
        ' folder\C:\subfolder below shows.
        Dim folder As String = NewFolderWithDrive()
        RunIn(folder,
            Sub()
                Using form As New Form1()
                    form.Show()
                    Dim button As Button = CType(form.Controls(buttonName), Button)
                    ' The answer must be queued before the click, because PerformClick blocks
                    ' inside the modal dialog until it closes.
                    WhenDialogOpens(
                        Sub(dialog)
                            Dim picker As FolderSelect = CType(dialog, FolderSelect)
                            Dim drive As TreeNode = picker.TreeView1.Nodes(0)
                            picker.TreeView1.SelectedNode = drive.Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = subfolder)
                            picker.btnSelect.PerformClick()
                        End Sub)
                    button.PerformClick()
                    Answered()
                    ' Both sides pass through DirectoryInfo.FullName, so a difference in
                    ' separators or redundant segments does not fail the comparison.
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
                    ' No ini file exists in the fresh folder, so cancelling must leave the
                    ' starting text and red colour in place.
                    Assert.Equal("\Models", form.ModelPathButton.Text)
                    Assert.Equal(Color.Red, form.ModelPathButton.ForeColor)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub HiddenFolderIsListedOnlyWithShowHiddenDirectory()
        Dim folder As String = NewFolderWithDrive()
        ' Dot-prefixed folders count as hidden, one under C: and one under Models; each is checked
        ' with the flag off and then on.
        Directory.CreateDirectory(Path.Combine(folder, "C:", ".cache"))
        Directory.CreateDirectory(Path.Combine(folder, "C:", "Models", ".old"))
        RunIn(folder,
            Sub()
                For Each showHidden As Boolean In {False, True}
                    Using picker As New FolderSelect() With {.ShowHiddenDirectory = showHidden}
                        picker.Show()
                        Dim listed As String() = picker.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(node) node.Text).ToArray()
                        Assert.Contains("Models", listed)
                        Assert.Equal(showHidden, listed.Contains(".cache"))
                        ' One level further down, where the tree is filled ahead of expanding.
                        Dim models As TreeNode = picker.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = "Models")
                        models.Expand()
                        Assert.Equal(showHidden, models.Nodes.Cast(Of TreeNode)().Any(Function(node) node.Text = ".old"))
                    End Using
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub KeypadKeysLeaveTheNodeFreeToExpandAndCollapse()
        Dim folder As String = NewFolderWithDrive()
        Directory.CreateDirectory(Path.Combine(folder, "C:", "Models", "Bjt"))
        RunIn(folder,
            Sub()
                Using picker As New FolderSelect()
                    ' Showing the picker gives it a window handle, which PressKey needs to focus
                    ' it through xdotool.
                    picker.Show()
                    Dim models As TreeNode = picker.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = "Models")
                    picker.TreeView1.SelectedNode = models
                    ' Minus on the collapsed node, then a click on its plus box; plus, then its minus box.
                    PressKey(picker, "KP_Subtract")
                    models.Expand()
                    Assert.True(models.IsExpanded)
                    PressKey(picker, "KP_Add")
                    models.Collapse()
                    Assert.False(models.IsExpanded)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub InitialDirectoryKeepsItsValueForAMissingPath()
        ' No window is shown, so this runs without RunIn; the second assignment names a missing
        ' subfolder and must be ignored.
        Dim folder As String = NewFolder()
        Using picker As New FolderSelect()
            picker.InitialDirectory = folder
            picker.InitialDirectory = Path.Combine(folder, "missing")
            Assert.Equal(folder, picker.InitialDirectory)
        End Using
    End Sub

End Class

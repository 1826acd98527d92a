''' <summary>
''' Builds a folder picker from a TreeView whose roots are the existing drives A: to Z:, listing
''' folders one level ahead so each visible node already knows whether it has children. Selecting a
''' node fills the level below its children, puts the cleaned path in the text box and records the
''' node and its DirectoryInfo; the read-only result properties report these afterwards unless
''' Cancel cleared them. Hidden and system folders are filtered as nodes are filled, by properties
''' that must be set before the form loads. Flags set on key-down for the Add and Subtract keys
''' block the opposite expand or collapse of the selected node until key-up.
''' </summary>
Public Class FolderSelect
#Region " Variables "

	''' <summary>
	''' Each letter is tried as a drive root in fillTree, and a letter with no existing root is
	''' skipped.
	''' </summary>
	Private driveLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
	''' <summary>
	''' Set on each selection and cleared by Cancel; the result properties return Nothing while it
	''' is Nothing or once the folder no longer exists.
	''' </summary>
	Private folder As System.IO.DirectoryInfo
	' The node chosen last; TreeView1.SelectedNode reads Nothing under Mono once the dialog has closed.
	Private selectedNode As TreeNode
	''' <summary>
	''' Set on Add key-down when the selected node is already expanded, so BeforeCollapse cancels a
	''' collapse of that node until key-up.
	''' </summary>
	Private SelectedNodeAlreadyExpanded As Boolean
	''' <summary>
	''' Set on Subtract key-down when the selected node is already collapsed, so BeforeExpand
	''' cancels an expansion of that node until key-up.
	''' </summary>
	Private SelectedNodeAlreadyCollapsed As Boolean
#End Region

#Region " private subroutines "

	''' <summary>
	''' Rebuilds the root level and gives each drive node two levels of folders at once, so expand
	''' glyphs show before any click; a drive that throws while being probed is written to the
	''' console and skipped.
	''' </summary>
	Private Sub fillTree()
		Dim driveLetter As Char
		Dim drivePath As String = ""
		Dim drive As System.IO.DirectoryInfo

		TreeView1.Nodes.Clear()

		For Each driveLetter In driveLetters
			drivePath = driveLetter & ":\"
			Try
				drive = New System.IO.DirectoryInfo(drivePath)
				If drive.Exists Then
					Dim driveNode As New TreeNode(drive.FullName)
					TreeView1.Nodes.Add(driveNode)
					getSubDirs(driveNode)
				End If
			Catch ex As Exception
				Console.WriteLine(ex.Message)
			End Try
		Next
	End Sub

	''' <summary>
	''' Fills parent only if it has no children yet, then gives each childless child its own first
	''' level, so the level below the visible one is always ready. A folder with no subfolders keeps
	''' a count of zero and is listed again on every call.
	''' </summary>
	Private Sub getSubDirs(ByVal parent As TreeNode)
		Dim parentInfo As System.IO.DirectoryInfo
		Dim current As TreeNode
		Dim info As System.IO.DirectoryInfo
		Dim bHiddenDirectory, bIsHiddenDirectory, bIsSystemDirectory As Boolean

		Try
			'If this node's sub items haven't been  filled yet...
			If parent.Nodes.Count = 0 Then
				parentInfo = New System.IO.DirectoryInfo(parent.FullPath)
				For Each info In parentInfo.GetDirectories()
					bIsHiddenDirectory = False
					bIsSystemDirectory = False
					bHiddenDirectory = False
					' A folder that is both hidden and system is shown if either show property is
					' on: with only ShowHiddenDirectory set, bHiddenDirectory becomes True twice
					' and is then reset to False at the first check below.
					If (GetAttr(info.FullName) And FileAttribute.Hidden) = FileAttribute.Hidden Then
						bIsHiddenDirectory = True
						bHiddenDirectory = True
					End If
					If (GetAttr(info.FullName) And FileAttribute.System) = FileAttribute.System Then
						bIsSystemDirectory = True
						bHiddenDirectory = True
					End If
					If bIsHiddenDirectory And bShowHiddenDirectory Then
						bHiddenDirectory = False
					End If
					If bIsSystemDirectory And bShowSystemDirectory Then
						bHiddenDirectory = False
					End If
					'Shows directory acccording to those two conditions
					If Not bHiddenDirectory Then
						Dim child As New TreeNode(info.Name)
						parent.Nodes.Add(child)
					End If
				Next
			End If
			'For each node in the passed parent nodes collection
			'see if those have been filled.  If not then fill 'em up.
			For Each current In parent.Nodes
				If current.Nodes.Count = 0 Then
					parentInfo = New System.IO.DirectoryInfo(current.FullPath)
					' An unreadable child folder throws here, and the catch leaves that child
					' empty instead of stopping its remaining siblings.
					Try
						For Each info In parentInfo.GetDirectories
							' Filled ahead of expanding, so hidden and system folders are left out here as above.
							bIsHiddenDirectory = (GetAttr(info.FullName) And FileAttribute.Hidden) = FileAttribute.Hidden
							bIsSystemDirectory = (GetAttr(info.FullName) And FileAttribute.System) = FileAttribute.System
							If Not (bIsHiddenDirectory Or bIsSystemDirectory) Or (bIsHiddenDirectory And bShowHiddenDirectory) Or (bIsSystemDirectory And bShowSystemDirectory) Then
								Dim child As New TreeNode(info.Name)
								current.Nodes.Add(child)
							End If
						Next
					Catch
					End Try
				End If
			Next
		Catch ex As Exception
			Console.WriteLine(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Drive text already ends in a backslash and FullPath joins with one, giving "C:\\Windows";
	''' the first doubled backslash past index 1 loses a character, giving "C:\Windows", while a
	''' root "C:\" has none and is returned unchanged.
	''' </summary>
	Private Function fixPath(ByVal node As TreeNode) As String
		Dim returnVal As String = ""
		Dim pos As Integer
		Dim ex As Exception

		Try
			returnVal = node.FullPath
			pos = returnVal.IndexOf("\\")
			If pos > 1 Then
				returnVal = node.FullPath.Remove(pos, 1)
			End If
		Catch ex
			Console.WriteLine(ex.Message)
		End Try
		Return returnVal
	End Function

#End Region

#Region " event handlers "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	''' <summary>
	''' Image indexes 1 and 3 mark an expanded node and 0 and 2 a collapsed one, the second of each
	''' pair being the image used while selected.
	''' </summary>
	Private Sub TreeView1_BeforeSelect(ByVal sender As Object, _
	 ByVal e As TreeViewCancelEventArgs) _
	 Handles TreeView1.BeforeSelect

		getSubDirs(e.Node)
		TextBox1.Text = fixPath(e.Node)
		folder = New IO.DirectoryInfo(e.Node.FullPath)
		selectedNode = e.Node

		If e.Node.IsExpanded Then
			e.Node.ImageIndex = 1
			e.Node.SelectedImageIndex = 3
		Else
			e.Node.ImageIndex = 0
			e.Node.SelectedImageIndex = 2
		End If

	End Sub

	Private Sub TreeView1_BeforeExpand(ByVal sender As Object, _
	 ByVal e As TreeViewCancelEventArgs) _
	 Handles TreeView1.BeforeExpand

		' The selected node may not expand while the Subtract key that found it collapsed is still
		' down.
		If e.Node Is TreeView1.SelectedNode Then

			If SelectedNodeAlreadyCollapsed Then
				e.Cancel = True
				Exit Sub
			End If

		End If

		' The node's children get their own first level here, so the nodes about to appear show
		' correct expand glyphs.
		getSubDirs(e.Node)
		e.Node.ImageIndex = 1
		e.Node.SelectedImageIndex = 3

	End Sub

	Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, _
	  ByVal e As TreeViewCancelEventArgs) _
	  Handles TreeView1.BeforeCollapse

		' A collapse of the selected node is cancelled while the Add key that found it expanded is
		' still down.
		If e.Node Is TreeView1.SelectedNode Then

			If SelectedNodeAlreadyExpanded Then
				e.Cancel = True
				Exit Sub
			End If

		End If

		e.Node.ImageIndex = 0
		e.Node.SelectedImageIndex = 2

	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, _
	 ByVal e As System.EventArgs) _
	 Handles btnCancel.Click

		' Clearing folder makes foldername, fullPath and info all return Nothing.
		folder = Nothing
		Me.Close()
	End Sub

	Private Sub btnSelect_Click(ByVal sender As System.Object, _
	 ByVal e As System.EventArgs) _
	 Handles btnSelect.Click

		' folder and selectedNode keep the last selection, which the properties then report.
		Me.Close()
	End Sub

	Private Sub FolderSelect_Load(ByVal sender As Object, _
	 ByVal e As System.EventArgs) _
	 Handles MyBase.Load
		Try
			fillTree()
			Me.Activate()
			Me.TreeView1.Select()

			' Overwrites the foldername if the property InitialDirectory
			'   is set before showing the Form
			If sInitialDirectory <> "" Then
				' Assigning SelectedNode raises BeforeSelect, which sets the text box, folder and
				' selectedNode as a click would.
				TreeView1.SelectedNode = GetInitialNode()
			End If

			' Expands the TreeView according to the InitialDirectoryExpanded
			If bInitialDirectoryExpanded Then
				TreeView1.SelectedNode.Expand()
			End If

		Catch ex As Exception
			' Any exception here is only written to the console, and the form still shows.
			Console.WriteLine(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Walks the tree one path segment at a time, case-insensitively, expanding each node so
	''' BeforeExpand fills the next level. For "D:\Data\Work" a trailing backslash is added, "D:\"
	''' matches a drive node, and "Data" then "Work" are matched until the remainder is empty.
	''' </summary>
	Private Function GetInitialNode() As TreeNode

		Dim Node2Return As TreeNode
		Dim iPos As Integer
		Dim sInitialDirectory As String
		Dim sCurrent As String

		sInitialDirectory = Me.sInitialDirectory

		If Not sInitialDirectory.EndsWith("\") Then
			sInitialDirectory &= "\"
		End If
		iPos = sInitialDirectory.IndexOf("\")
		sCurrent = sInitialDirectory.Substring(0, iPos + 1)

		For Each Node2Return In TreeView1.Nodes
			If Node2Return.Text.ToLower = sCurrent.ToLower Then

				'Because all Drives were already expanded
				sInitialDirectory = sInitialDirectory.Remove(0, iPos + 1)

				Do Until sInitialDirectory = ""
					Node2Return.Expand()
					iPos = sInitialDirectory.IndexOf("\")
					sCurrent = sInitialDirectory.Substring(0, iPos)

					' If no child matches, Node2Return stays on the last matched node and the next
					' segment is searched under it.
					For Each Node As TreeNode In Node2Return.Nodes
						If Node.Text.ToLower = sCurrent.ToLower Then
							Node2Return = Node
							Exit For
						End If
					Next

					sInitialDirectory = sInitialDirectory.Remove(0, iPos + 1)
				Loop
				Exit For
			End If
		Next
		Return Node2Return
	End Function

	Private Sub FolderSelect_KeyDown(ByVal sender As Object, _
	  ByVal e As System.Windows.Forms.KeyEventArgs) _
	  Handles MyBase.KeyDown

		Select Case e.KeyCode
			Case Keys.Add

				SelectedNodeAlreadyExpanded = TreeView1.SelectedNode.IsExpanded
				SelectedNodeAlreadyCollapsed = False

			Case Keys.Subtract

				SelectedNodeAlreadyExpanded = False
				SelectedNodeAlreadyCollapsed = Not TreeView1.SelectedNode.IsExpanded

			Case Keys.Left

				' Only the expanded flag is cleared, so Left can still collapse the selected node.
				SelectedNodeAlreadyExpanded = False
		End Select
	End Sub

	Private Sub FolderSelect_KeyUp(ByVal sender As Object, _
	  ByVal e As System.Windows.Forms.KeyEventArgs) _
	  Handles MyBase.KeyUp

		' The flags guard only the key press that set them, so a later click or arrow key can
		' expand or collapse the node again.
		SelectedNodeAlreadyExpanded = False
		SelectedNodeAlreadyCollapsed = False
	End Sub

#End Region

#Region " Properties "

	Public ReadOnly Property foldername() As String
		Get
			If Not IsNothing(folder) AndAlso folder.Exists Then
				Dim returnval As String
				Dim pos As Integer

				returnval = fixPath(selectedNode)
				' For a drive root "C:\" the last backslash is at index 2, so the name returned is
				' an empty string.
				pos = returnval.LastIndexOf("\")
				Return returnval.Substring(pos + 1)
			Else
				Return Nothing
			End If
		End Get
	End Property

	''' <summary>
	''' Returns the cleaned path of the selected node, or Nothing before any selection, after Cancel
	''' or once the folder has gone.
	''' </summary>
	Public ReadOnly Property fullPath() As String
		Get
			If Not IsNothing(folder) AndAlso folder.Exists AndAlso _
				 Not IsNothing(selectedNode) Then
				Return fixPath(selectedNode)
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property info() As System.IO.DirectoryInfo
		Get
			' The check runs on every read, so a folder deleted after selection yields Nothing.
			If Not IsNothing(folder) AndAlso folder.Exists Then
				Return folder
			Else
				Return Nothing
			End If
		End Get
	End Property

	Private sInitialDirectory As String
	Private bInitialDirectoryExpanded As Boolean
	''' <summary>
	''' Read only while nodes are filled, so changing them after load does not refilter nodes
	''' already listed.
	''' </summary>
	Private bShowHiddenDirectory, bShowSystemDirectory As Boolean

	Public Property InitialDirectory() As String
		Get
			Return sInitialDirectory
		End Get
		Set(ByVal Value As String)
			' A path that does not exist is ignored and the previous value is kept.
			If System.IO.Directory.Exists(Value) Then
				sInitialDirectory = Value.Trim
			End If
		End Set
	End Property

	Public Property InitialDirectoryExpanded() As Boolean
		Get
			Return bInitialDirectoryExpanded
		End Get
		Set(ByVal Value As Boolean)
			bInitialDirectoryExpanded = Value
		End Set
	End Property

	Public Property ShowHiddenDirectory() As Boolean
		Get
			Return bShowHiddenDirectory
		End Get
		Set(ByVal Value As Boolean)
			bShowHiddenDirectory = Value
		End Set
	End Property

	Public Property ShowSystemDirectory() As Boolean
		Get
			Return bShowSystemDirectory
		End Get
		Set(ByVal Value As Boolean)
			bShowSystemDirectory = Value
		End Set
	End Property

#End Region

End Class

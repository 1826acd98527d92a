Partial Class FolderSelect
	Inherits System.Windows.Forms.Form

	Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
	Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnSelect As System.Windows.Forms.Button
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Label1 As System.Windows.Forms.Label

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

#Region " Windows Form Designer generated code "

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FolderSelect))
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.TextBox1 = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.btnSelect = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.TreeView1 = New System.Windows.Forms.TreeView
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.Panel1.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.Panel3.SuspendLayout()
		Me.SuspendLayout()
		'
		'Panel1
		'
		Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TextBox1, Me.Label1})
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel1.DockPadding.All = 10
		Me.Panel1.Location = New System.Drawing.Point(6, 6)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(280, 66)
		Me.Panel1.TabIndex = 0
		'
		'TextBox1
		'
		Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.TextBox1.Location = New System.Drawing.Point(10, 33)
		Me.TextBox1.Name = "TextBox1"
		Me.TextBox1.ReadOnly = True
		Me.TextBox1.Size = New System.Drawing.Size(260, 23)
		Me.TextBox1.TabIndex = 0
		Me.TextBox1.TabStop = False
		Me.TextBox1.Text = ""
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Label1.Location = New System.Drawing.Point(10, 10)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(50, 16)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "Full Path"
		'
		'Panel2
		'
		Me.Panel2.AutoScroll = True
		Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnSelect, Me.btnCancel})
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel2.DockPadding.All = 10
		Me.Panel2.Location = New System.Drawing.Point(6, 222)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(280, 45)
		Me.Panel2.TabIndex = 1
		'
		'btnSelect
		'
		Me.btnSelect.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnSelect.Dock = System.Windows.Forms.DockStyle.Left
		Me.btnSelect.Location = New System.Drawing.Point(10, 10)
		Me.btnSelect.Name = "btnSelect"
		Me.btnSelect.Size = New System.Drawing.Size(75, 25)
		Me.btnSelect.TabIndex = 1
		Me.btnSelect.Text = "&Select"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
		Me.btnCancel.Location = New System.Drawing.Point(195, 10)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 25)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "&Cancel"
		'
		'Panel3
		'
		Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.TreeView1})
		Me.Panel3.DockPadding.All = 10
		Me.Panel3.Location = New System.Drawing.Point(6, 72)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(280, 152)
		Me.Panel3.TabIndex = 5
		'
		'TreeView1
		'
		Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TreeView1.ImageList = Me.ImageList1
		Me.TreeView1.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.TreeView1.Location = New System.Drawing.Point(10, 10)
		Me.TreeView1.Name = "TreeView1"
		Me.TreeView1.Size = New System.Drawing.Size(260, 132)
		Me.TreeView1.TabIndex = 0
		'
		'ImageList1
		'
		Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
		Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		'
		'FolderSelect
		'
		Me.AcceptButton = Me.btnSelect
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(292, 273)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.Panel3, Me.Panel2})
		Me.DockPadding.All = 6
		Me.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(230, 300)
		Me.Name = "FolderSelect"
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Select Directory"
		Me.Panel1.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.Panel3.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class

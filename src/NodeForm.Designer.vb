Partial Class NodeForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents NodeRichTextBox As System.Windows.Forms.RichTextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(NodeForm))
        Me.NodeRichTextBox = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'NodeRichTextBox
        '
        Me.NodeRichTextBox.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.NodeRichTextBox.Name = "NodeRichTextBox"
        Me.NodeRichTextBox.ReadOnly = True
        Me.NodeRichTextBox.Size = New System.Drawing.Size(248, 200)
        Me.NodeRichTextBox.TabIndex = 0
        Me.NodeRichTextBox.Text = ""
        '
        'NodeForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(248, 198)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.NodeRichTextBox})
        Me.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "NodeForm"
        Me.Text = "Node Mapping"
        Me.ResumeLayout(False)

    End Sub

End Class

Partial Class Form1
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

    Friend WithEvents NetlistReportButton As System.Windows.Forms.Button
    Friend WithEvents NodeReportButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SubcktPathButton As System.Windows.Forms.Button
    Friend WithEvents NetlistInSelectButton As System.Windows.Forms.Button
    Friend WithEvents ModelPathButton As System.Windows.Forms.Button
    Friend WithEvents SelectSchematicButton As System.Windows.Forms.Button
    Friend WithEvents OutFileButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ProcessButton As System.Windows.Forms.Button
    Friend WithEvents MessagesRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.NetlistInSelectButton = New System.Windows.Forms.Button
        Me.SelectSchematicButton = New System.Windows.Forms.Button
        Me.OutFileButton = New System.Windows.Forms.Button
        Me.ProcessButton = New System.Windows.Forms.Button
        Me.MessagesRichTextBox = New System.Windows.Forms.RichTextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ModelPathButton = New System.Windows.Forms.Button
        Me.SubcktPathButton = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.NodeReportButton = New System.Windows.Forms.Button
        Me.NetlistReportButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'NetlistInSelectButton
        '
        Me.NetlistInSelectButton.Font = New System.Drawing.Font("Comic Sans MS", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NetlistInSelectButton.ForeColor = System.Drawing.Color.Red
        Me.NetlistInSelectButton.Location = New System.Drawing.Point(48, 32)
        Me.NetlistInSelectButton.Name = "NetlistInSelectButton"
        Me.NetlistInSelectButton.Size = New System.Drawing.Size(192, 40)
        Me.NetlistInSelectButton.TabIndex = 0
        Me.NetlistInSelectButton.Text = "Select Input Circad Netlist"
        '
        'SelectSchematicButton
        '
        Me.SelectSchematicButton.Font = New System.Drawing.Font("Comic Sans MS", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectSchematicButton.ForeColor = System.Drawing.Color.Red
        Me.SelectSchematicButton.Location = New System.Drawing.Point(48, 80)
        Me.SelectSchematicButton.Name = "SelectSchematicButton"
        Me.SelectSchematicButton.Size = New System.Drawing.Size(192, 40)
        Me.SelectSchematicButton.TabIndex = 1
        Me.SelectSchematicButton.Text = "Select Input Circad Schematic"
        '
        'OutFileButton
        '
        Me.OutFileButton.Font = New System.Drawing.Font("Comic Sans MS", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutFileButton.ForeColor = System.Drawing.Color.Red
        Me.OutFileButton.Location = New System.Drawing.Point(48, 128)
        Me.OutFileButton.Name = "OutFileButton"
        Me.OutFileButton.Size = New System.Drawing.Size(192, 40)
        Me.OutFileButton.TabIndex = 2
        Me.OutFileButton.Text = "Select Spice Netlist to Write"
        '
        'ProcessButton
        '
        Me.ProcessButton.BackColor = System.Drawing.SystemColors.Control
        Me.ProcessButton.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessButton.Location = New System.Drawing.Point(8, 176)
        Me.ProcessButton.Name = "ProcessButton"
        Me.ProcessButton.Size = New System.Drawing.Size(96, 32)
        Me.ProcessButton.TabIndex = 3
        Me.ProcessButton.Text = "Process"
        '
        'MessagesRichTextBox
        '
        Me.MessagesRichTextBox.Font = New System.Drawing.Font("Comic Sans MS", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MessagesRichTextBox.Location = New System.Drawing.Point(8, 216)
        Me.MessagesRichTextBox.Name = "MessagesRichTextBox"
        Me.MessagesRichTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.MessagesRichTextBox.Size = New System.Drawing.Size(232, 88)
        Me.MessagesRichTextBox.TabIndex = 4
        Me.MessagesRichTextBox.Text = ""
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel.Font = New System.Drawing.Font("Comic Sans MS", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(8, 8)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(232, 16)
        Me.TitleLabel.TabIndex = 5
        Me.TitleLabel.Text = "Spice Netlist Extractor for Circad"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Comic Sans MS", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(184, 200)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Messages"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "doc1"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Comic Sans MS", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 32)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Input Netlist"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Comic Sans MS", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 32)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Input Sch"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Comic Sans MS", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 32)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Spice Netlist"
        '
        'ModelPathButton
        '
        Me.ModelPathButton.Font = New System.Drawing.Font("Comic Sans MS", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModelPathButton.ForeColor = System.Drawing.Color.Red
        Me.ModelPathButton.Location = New System.Drawing.Point(48, 312)
        Me.ModelPathButton.Name = "ModelPathButton"
        Me.ModelPathButton.Size = New System.Drawing.Size(192, 24)
        Me.ModelPathButton.TabIndex = 10
        Me.ModelPathButton.Text = "\Models"
        '
        'SubcktPathButton
        '
        Me.SubcktPathButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubcktPathButton.ForeColor = System.Drawing.Color.Red
        Me.SubcktPathButton.Location = New System.Drawing.Point(48, 344)
        Me.SubcktPathButton.Name = "SubcktPathButton"
        Me.SubcktPathButton.Size = New System.Drawing.Size(192, 24)
        Me.SubcktPathButton.TabIndex = 11
        Me.SubcktPathButton.Text = "\Include"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Comic Sans MS", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(0, 320)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Models"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Comic Sans MS", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(0, 344)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Subckt"
        '
        'NodeReportButton
        '
        Me.NodeReportButton.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NodeReportButton.Location = New System.Drawing.Point(112, 176)
        Me.NodeReportButton.Name = "NodeReportButton"
        Me.NodeReportButton.Size = New System.Drawing.Size(64, 16)
        Me.NodeReportButton.TabIndex = 15
        Me.NodeReportButton.Text = "Nodes"
        '
        'NetlistReportButton
        '
        Me.NetlistReportButton.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NetlistReportButton.Location = New System.Drawing.Point(112, 192)
        Me.NetlistReportButton.Name = "NetlistReportButton"
        Me.NetlistReportButton.Size = New System.Drawing.Size(64, 16)
        Me.NetlistReportButton.TabIndex = 16
        Me.NetlistReportButton.Text = "SNet"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(248, 374)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.NetlistReportButton, Me.NodeReportButton, Me.Label6, Me.Label5, Me.SubcktPathButton, Me.ModelPathButton, Me.Label4, Me.Label3, Me.Label2, Me.Label1, Me.TitleLabel, Me.MessagesRichTextBox, Me.ProcessButton, Me.OutFileButton, Me.SelectSchematicButton, Me.NetlistInSelectButton})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Cardamom"
        Me.ResumeLayout(False)

    End Sub
End Class

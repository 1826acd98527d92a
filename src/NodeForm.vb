''' <summary>
''' Read-only text window; same-assembly code fills the Friend NodeRichTextBox.
''' </summary>
Public Class NodeForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Intentionally empty; the designer builds everything.
    ''' </summary>
    Private Sub NodeForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class

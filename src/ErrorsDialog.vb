''' <summary>
''' Displays a given title, summary message and detail text in a form that closes when OK is
''' clicked.
''' </summary>
Public Class ErrorsDialog

    Public Sub New(ByVal title As String, ByVal message As String, ByVal messages As String)
        InitializeComponent()
        Me.Text = title
        Me.messageLbl.Text = message
        Me.messagesTxt.Text = messages
    End Sub

    Private Sub okBtn_Click(sender As Object, e As EventArgs) Handles okBtn.Click
        Me.Close()
    End Sub
End Class

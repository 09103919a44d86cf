''' <summary>
''' Shows a note field in a large box; OK writes the edited text back to oTextbox.
''' </summary>
Public Class frmNotes

    Public oTextbox As TextBox
    Public ofrmMain2 As frmMain2

    Private Sub frmNotes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not AppIcon Is Nothing Then
            Me.Icon = AppIcon
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        oTextbox.Text = TextBox1.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class

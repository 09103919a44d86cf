Option Strict On

Public Class frmAbout

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub lnkURL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkURL.LinkClicked
        ShellOpen("http://www.contoso.example")
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Without an application icon, the form keeps its current icon and picture.
        If Not AppIcon Is Nothing Then
            Me.Icon = AppIcon
            picIcon.Image = AppIcon.ToBitmap
        End If

        ' Widens to a range ending at the current year once the clock passes the first year.
        Dim lsCopyright As String = "2005"
        If Now().Year > 2005 Then
            lsCopyright = "2005-" & Now().Year()
        End If

        Me.Text = "About.."
        lblCopy.Text = AppName & ".  Version " & VersionNumber & " Copyright " & lsCopyright & " Contoso Labs.  All rights reserved."
    End Sub

End Class

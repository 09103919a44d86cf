''' <summary>
''' Adds a value to the lookup file DataName.txt. The caller sets mode ("add"), DataName, lblItem
''' and the caption; the value added is kept in LastItemAdded and, when mfrmMultiSelectLookup is
''' given, added there checked.
''' </summary>
Public Class frmItemMaint

    Public mode As String
    Public DataName As String
    Public mfrmMultiSelectLookup As frmMultiSelectLookup

    Private Sub frmItemMaint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not AppIcon Is Nothing Then
            Me.Icon = AppIcon
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim lsItem As String = Trim(txtItem.Text)
        If lsItem = "" Then
            MsgBox("Enter a value.", MsgBoxStyle.OkOnly, "Info")
            txtItem.Focus()
            Exit Sub
        End If
        If Not AddItemToLookupFile(DataName, lsItem, True) Then
            txtItem.Focus()
            Exit Sub
        End If
        LastItemAdded = lsItem
        If Not mfrmMultiSelectLookup Is Nothing Then
            mfrmMultiSelectLookup.chklstItem.Items.Add(lsItem, True)
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class

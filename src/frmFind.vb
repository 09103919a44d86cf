''' <summary>
''' Sets the search to one Searchable field and a value; the caller reloads the list on OK.
''' </summary>
Public Class frmFind

    ' The field names, in the order of cboField.
    Dim aNames As New ArrayList

    Private Sub frmFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fld As FieldDefinition
        If Not AppIcon Is Nothing Then
            Me.Icon = AppIcon
        End If
        For Each fld In aFieldDefinitions
            If fld.Searchable Then
                aNames.Add(fld.Name)
                cboField.Items.Add(ReplaceUnderscoresWithSpaces(fld.DisplayName))
            End If
        Next
        If cboField.Items.Count > 0 Then cboField.SelectedIndex = 0
    End Sub

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        If cboField.SelectedIndex = -1 Or Trim(txtValue.Text) = "" Then
            MsgBox("Pick a field and enter a value to find.", MsgBoxStyle.OkOnly, "Info")
            txtValue.Focus()
            Exit Sub
        End If
        FindDataname = CStr(aNames(cboField.SelectedIndex))
        FindDatavalue = Trim(txtValue.Text)
        Me.DialogResult = DialogResult.OK
    End Sub

End Class

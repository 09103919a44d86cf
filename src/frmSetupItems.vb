Imports System.IO

''' <summary>
''' Shows the list of a lookup field and adds to it or deletes from it; the main window's combo
''' boxes are refilled after each change.
''' </summary>
Public Class frmSetupItems

    Public ofrmMain2 As frmMain2

    ' The lookup fields, in the order of cboField.
    Dim aFields As New ArrayList

    ''' <summary>
    ''' Only lookup fields are listed. aFields and cboField are filled together, so the combo's
    ''' index selects the matching definition. When there are no lookup fields, nothing is selected.
    ''' </summary>
    Private Sub frmSetupItems_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fld As FieldDefinition
        If Not AppIcon Is Nothing Then
            Me.Icon = AppIcon
        End If
        For Each fld In aFieldDefinitions
            If fld.Lookup Then
                aFields.Add(fld)
                cboField.Items.Add(ReplaceUnderscoresWithSpaces(fld.DisplayName))
            End If
        Next
        If cboField.Items.Count > 0 Then cboField.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Relies on cboField.SelectedIndex being a valid index into aFields.
    ''' </summary>
    Private Function CurrentField() As FieldDefinition
        Return CType(aFields(cboField.SelectedIndex), FieldDefinition)
    End Function

    Private Sub cboField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField.SelectedIndexChanged
        lstItems.Items.Clear()
        ' The list shows the lookup file's non-blank lines in file order.
        lstItems.Items.AddRange(ReadLookupFile(CurrentField().Name).ToArray())
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If cboField.SelectedIndex = -1 Then Exit Sub
        ' frmItemMaint is shown modally, so ItemsChanged runs once the dialog closes, whether or
        ' not an item was added.
        Dim frm As New frmItemMaint
        frm.mode = "add"
        frm.DataName = CurrentField().Name
        frm.lblItem.Text = "Description"
        frm.Text = "Add New " & CurrentField().DisplayName
        frm.ShowDialog()
        ItemsChanged()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If lstItems.SelectedIndex = -1 Then
            MsgBox("Click on an item to delete.", MsgBoxStyle.OkOnly, "Info")
            Exit Sub
        End If
        ' The lookup file is rewritten from whatever remains in the list, so the item is removed
        ' from the list first. For example, deleting the second of three items writes two lines.
        lstItems.Items.RemoveAt(lstItems.SelectedIndex)
        Dim lsItems(lstItems.Items.Count - 1) As String
        lstItems.Items.CopyTo(lsItems, 0)
        File.WriteAllLines(StripBackSlash(PathName(CurrentDatabasePath)) & "\" & CurrentField().Name & ".txt", lsItems)
        ItemsChanged()
    End Sub

    ''' <summary>
    ''' The steps run in this order: reload this form's list from the file, refill the main window's
    ''' combo boxes for the field, then redraw its page.
    ''' </summary>
    Private Sub ItemsChanged()
        cboField_SelectedIndexChanged(cboField, EventArgs.Empty)
        ofrmMain2.RepopulateCombo(CurrentField().Name, False)
        ofrmMain2.DrawPage()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class

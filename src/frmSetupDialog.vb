''' <summary>
''' Edits one [ReportN] section of the .def: its title, the fields ticked (those it had keep their
''' order, new ones follow in field order) and the sort field. The main window's Reports menu is refreshed on save.
''' </summary>
Public Class frmSetupDialog

    ''' <summary>
    ''' Set by the form that opens this dialog. Save calls SetupReportMenus on it, so it must be
    ''' assigned before Save is clicked.
    ''' </summary>
    Public oMainForm2 As frmMain2

    Private Sub frmSetupDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fld As FieldDefinition
        Dim i As Integer
        If Not AppIcon Is Nothing Then
            Me.Icon = AppIcon
        End If
        ' Both lists get one entry per field definition, in the same order. An item's index in
        ' either list is therefore also its index into aFieldDefinitions, and the other handlers
        ' rely on that.
        For Each fld In aFieldDefinitions
            chklstFields.Items.Add(ReplaceUnderscoresWithSpaces(fld.DisplayName))
            cboSortBy.Items.Add(ReplaceUnderscoresWithSpaces(fld.DisplayName))
        Next
        ' Report numbers run from 1 to 20. Selecting the first one raises
        ' cboReport_SelectedIndexChanged, which loads [Report1] into the form.
        For i = 1 To 20
            cboReport.Items.Add(CStr(i))
        Next
        cboReport.SelectedIndex = 0
    End Sub

    Private Sub cboReport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReport.SelectedIndexChanged
        Dim lsSection As String = "Report" & cboReport.Text
        ' The spaces are removed and the list is wrapped in commas so that only whole names match.
        ' With Fields "Title, Year" the string becomes ",title,year,", so ",year," is found but a
        ' partial name like ",yea," is not.
        Dim lsFields As String = "," & LCase(Replace(GetIniValue(CurrentDatabasePath, lsSection, "Fields", ""), " ", "")) & ","
        Dim lsSortBy As String = LCase(GetIniValue(CurrentDatabasePath, lsSection, "SortBy", ""))
        Dim i As Integer
        txtTitle.Text = GetIniValue(CurrentDatabasePath, lsSection, "Title", "")
        ' The sort field is cleared first, so a report with no SortBy, or with one naming an
        ' unknown field, shows no sort field.
        cboSortBy.SelectedIndex = -1
        For i = 0 To aFieldDefinitions.Count - 1
            chklstFields.SetItemChecked(i, InStr(lsFields, "," & LCase(CType(aFieldDefinitions(i), FieldDefinition).Name) & ",") > 0)
            If LCase(CType(aFieldDefinitions(i), FieldDefinition).Name) = lsSortBy Then cboSortBy.SelectedIndex = i
        Next
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim lsSection As String = "Report" & cboReport.Text
        Dim lsFields As String = ""
        Dim lsName As String
        Dim i As Integer
        ' Nothing is written unless a title is entered and at least one field is ticked.
        If Trim(txtTitle.Text) = "" Or chklstFields.CheckedIndices.Count = 0 Then
            MsgBox("Enter a title and tick at least one field.", MsgBoxStyle.OkOnly, "Info")
            Exit Sub
        End If
        ' The first pass keeps the stored order. For example, stored "Year,Title" with Title, Year
        ' and Genre ticked gives ",Year,Title" here.
        For Each lsName In Split(GetIniValue(CurrentDatabasePath, lsSection, "Fields", ""), ",")
            For Each i In chklstFields.CheckedIndices
                If LCase(Trim(lsName)) = LCase(CType(aFieldDefinitions(i), FieldDefinition).Name) Then lsFields = lsFields & "," & CType(aFieldDefinitions(i), FieldDefinition).Name
            Next
        Next
        ' The second pass appends the ticked fields not yet listed, in field order, so the example
        ' becomes ",Year,Title,Genre". Mid then drops the leading comma when the list is saved.
        For Each i In chklstFields.CheckedIndices
            If InStr(LCase(lsFields) & ",", "," & LCase(CType(aFieldDefinitions(i), FieldDefinition).Name) & ",") = 0 Then lsFields = lsFields & "," & CType(aFieldDefinitions(i), FieldDefinition).Name
        Next
        SaveIniValue(CurrentDatabasePath, lsSection, "Title", Trim(txtTitle.Text))
        SaveIniValue(CurrentDatabasePath, lsSection, "Fields", Mid(lsFields, 2))
        ' An empty SortBy is written rather than leaving the old key in place, so clearing the
        ' sort field takes effect.
        If cboSortBy.SelectedIndex = -1 Then
            SaveIniValue(CurrentDatabasePath, lsSection, "SortBy", "")
        Else
            SaveIniValue(CurrentDatabasePath, lsSection, "SortBy", CType(aFieldDefinitions(cboSortBy.SelectedIndex), FieldDefinition).Name)
        End If
        ' The menu is rebuilt only after all three keys have been written.
        oMainForm2.SetupReportMenus()
        Me.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class

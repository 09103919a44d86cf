''' <summary>
''' Before showing, the caller sets SelectedItems, DataName and DisplayDataName, and optionally
''' ReturnToControl. The result comes back in Collect.aSelectedValues, in ReturnToControl and
''' through Collect.CancelMultiSelectLookup.
''' </summary>
Public Class frmMultiSelectLookup

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Variable Declarations "
    ''' <summary>
    ''' Values from the current record that have not yet been matched in the lookup file.
    ''' </summary>
    Dim aSelected As ArrayList

    Public SelectedItems As String
    Public DataName As String
    Public DisplayDataName As String
    ''' <summary>
    ''' May be Nothing, in which case the result is available only through aSelectedValues.
    ''' </summary>
    Public ReturnToControl As Control

    Private Sub lnkSelectAll_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSelectAll.LinkClicked
        Dim i As Integer

        For i = 0 To chklstItem.Items.Count - 1
            chklstItem.SetItemChecked(i, True)
        Next

    End Sub
#End Region

    Private Sub lnkSelectNone_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSelectNone.LinkClicked
        Dim i As Integer

        For i = 0 To chklstItem.Items.Count - 1
            chklstItem.SetItemChecked(i, False)
        Next

    End Sub


    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub

    Private Sub frmMultiSelectLookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim n As Integer

        Dim fn As Integer
        Dim LookupFile As String
        Dim DefaultFile As String
        Dim sLookup As String
        Dim bFound As Boolean

        If Not AppIcon Is Nothing Then
            Me.Icon = AppIcon
        End If

        ' Set before anything else, so any way of closing other than Select reads as cancelled.
        Collect.CancelMultiSelectLookup = True

        aSelected = New ArrayList

        'Get all the selected items in the current record
        sLookup = ""
        ' The string is split one character at a time, so MultiItemDelimiter must be a single
        ' character. Parts are trimmed and empty parts dropped. With "," as the delimiter, "Red,
        ' Blue,, Green" gives Red, Blue and Green.
        For n = 1 To Len(SelectedItems)
            If Mid(SelectedItems, n, 1) <> MultiItemDelimiter Then
                sLookup = sLookup + Mid(SelectedItems, n, 1)
            Else
                sLookup = Trim(sLookup)
                'Don't save it to list if it's null (which shouldn't even be a possibility if reconstructing the string
                'is done properly)
                If Not sLookup = "" Then
                    aSelected.Add(sLookup)
                End If
                sLookup = ""
            End If
        Next

        ' The last part has no trailing delimiter, so it is added after the loop.
        sLookup = Trim(sLookup)
        'Don't save it to list if it's null (which shouldn't even be a possibility if reconstructing the string 
        'is done properly)
        If Not sLookup = "" Then
            aSelected.Add(sLookup)
        End If
        sLookup = ""

        'Empty contents of list
        chklstItem.Items.Clear()

        'Get path of lookup table given the database path
        LookupFile = StripBackSlash(PathName(CurrentDatabasePath)) + "\" + DataName + ".txt"

        'Get default lookup file path
        DefaultFile = StripBackSlash(PathName(System.Windows.Forms.Application.ExecutablePath)) + "\" + DataName + ".default"

        ' The lookup file is DataName.txt beside the database. On first use it is copied from
        ' DataName.default in the program folder if that exists. A failed copy shows the error and
        ' leaves the list empty.
        If Not System.IO.File.Exists(LookupFile) Then
            If System.IO.File.Exists(DefaultFile) Then
                'If the database has no lookup table but a default one exists in the application path then
                'use that as the new lookup file
                Try
                    System.IO.File.Copy(DefaultFile, LookupFile)
                Catch ex As System.Exception
                    ShowErrorMessage(ex)
                    Exit Sub
                End Try

            Else
                'File does not exist so create it by opening it for output
                fn = FreeFile()
                ' With no default file, an empty lookup file is created and read below.
                FileOpen(fn, LookupFile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                ' fo and fc are bumped on every open and close. Keep each FileOpen and FileClose
                ' paired with its increment.
                fo = fo + 1
                FileClose(fn)
                fc = fc + 1
            End If

        End If


        'Open lookup file
        fn = FreeFile()
        FileOpen(fn, LookupFile, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

        fo = fo + 1

        'Load lookup values and mark those that belong in selected items variable as checked 
        While Not EOF(fn)
            bFound = False
            sLookup = LineInput(fn)
            ' Blank lines are skipped. Other lines are added exactly as read.
            If Not sLookup = "" Then
                ' Matching is trimmed and case-insensitive. The loop runs backward so removals do
                ' not shift entries still to be visited.
                For n = aSelected.Count - 1 To 0 Step -1
                    'If this Item is selected by the current record then remove it from the selected
                    'aray since we do not want to add duplicate records to the table because
                    'the absence of a value on the table could interpreted incorrectly to mean
                    'the current record did not a value defined
                    If LCase(Trim(CStr(aSelected(n)))) = LCase(Trim(sLookup)) Then
                        aSelected.Remove(aSelected(n))
                        bFound = True
                    End If
                Next

                'Check this item in the list if it is found in the selected items
                chklstItem.Items.Add(sLookup, bFound)

            End If
        End While

        FileClose(fn)
        fc = fc + 1

        'For any remaining items in selected items
        'that do noexist as lookup values, add and check them
        If aSelected.Count > 0 Then
            ' Record values that are not in the file are added to the list checked and appended to
            ' the lookup file, so they are offered next time.
            For n = 0 To aSelected.Count - 1
                'check it in the list because the user has selected it and it has been removed from the array
                'indicating that it already exists as an item in the lookup table
                chklstItem.Items.Add(aSelected(n), True)

                'Now add the item to the lookup table
                AddItemToLookupFile(DataName, CStr(aSelected(n)), False)
            Next

        End If

        ' The list is sorted, so this selects the alphabetically first entry for keyboard use.
        If Me.chklstItem.Items.Count > 0 Then
            chklstItem.SetSelected(0, True)
        End If

        chklstItem.Focus()

    End Sub

    ''' <summary>
    ''' Checked values are returned in list order, joined by the delimiter and a space, for example
    ''' "Blue, Red". The load parser trims, so this text splits back into the same values. With
    ''' nothing checked, an empty string is returned.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        Dim n As Integer
        Dim sValues As String
        sValues = ""
        Collect.aSelectedValues.Clear()

        'Get all checked items 
        For n = 0 To chklstItem.CheckedItems.Count - 1
            'populate array of selected values
            Collect.aSelectedValues.Add(chklstItem.CheckedItems(n))
            If Not sValues = "" Then
                sValues = sValues + MultiItemDelimiter + " "
            End If
            sValues = sValues & chklstItem.CheckedItems(n)
        Next

        'Inform lookup calling procedure to continue processing
        Collect.CancelMultiSelectLookup = False

        'Return the selected values to the calling procedures return to control
        If Not ReturnToControl Is Nothing Then
            ReturnToControl.Text = sValues
        End If

        'Unload
        Me.Close()
    End Sub


    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        InsertItem()
    End Sub

    Private Sub chklstItem_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chklstItem.KeyDown
        ' Ins works like the Add button.
        If e.KeyCode = Keys.Insert Then
            InsertItem()
        End If
    End Sub

    Private Sub InsertItem()
        Dim frm As New frmItemMaint

        frm.mode = "add"
        frm.mfrmMultiSelectLookup = Me
        frm.DataName = DataName
        frm.lblItem.Text = "Description"
        frm.Text = "Add New " + DisplayDataName
        frm.ShowDialog()

        'this allows the user to press insert for more than one item in the list
        chklstItem.Focus()

    End Sub

End Class

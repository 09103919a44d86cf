Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form
#Region " Variable Declarations "
    ''' <summary>
    ''' Whether the page differs from what was loaded or last saved. EditItem clears it, AddItem
    ''' sets it to its copy flag, and the field handlers only ever raise it.
    ''' </summary>
    Public ChangesMade As Boolean
    ''' <summary>
    ''' The value a field held when it was entered; the Leave handlers compare against it.
    ''' </summary>
    Private EnterTextboxValue As String = ""
    ''' <summary>
    ''' One FieldImage an image field, by FieldDefinition.ImageIndex.
    ''' </summary>
    Private aFieldImages As New ArrayList
    ''' <summary>
    ''' The lines of the last report, its columns split by a Tab; the first line is the title.
    ''' </summary>
    Public ReportLines As ArrayList
    ''' <summary>
    ''' Index of the next report line to draw. ReportBeginPrint sets it to 0 and ReportPrintPage
    ''' advances it, so each page carries on where the one before stopped.
    ''' </summary>
    Private ReportLine As Integer
#End Region

#Region " Collection "
    ''' <summary>
    ''' Shows the collection whose definitions are loaded: its fields, report menus and items.
    ''' </summary>
    Public Sub OpenCollection()
        Dim fld As FieldDefinition
        ' Controls are found by name (type plus field number), so the previous collection's
        ' controls must go before BuildControls makes new ones with the same names.
        pnlWork.Controls.Clear()
        aFieldImages.Clear()
        ' Images are later looked up as aFieldImages(fld.ImageIndex), so the position each
        ' FieldImage gets here must equal its field's ImageIndex. This holds when image fields are
        ' numbered from 0 in definition order.
        For Each fld In aFieldDefinitions
            If fld.Type = "image" Then
                Dim loImage As New FieldImage
                loImage.ImageIndex = fld.ImageIndex
                aFieldImages.Add(loImage)
            End If
        Next
        ' AlignControls positions the controls BuildControls creates, so this order is kept.
        ' InitialLoad runs last, once the page exists to receive values.
        BuildControls()
        AlignControls()
        SetupReportMenus()
        InitialLoad()
    End Sub

    Public Sub SetChangesMade(ByVal abChangesMade As Boolean)
        ChangesMade = abChangesMade
    End Sub

    ''' <summary>
    ''' The control named asType followed by the field number, or Nothing.
    ''' </summary>
    Public Function GetControlByTypeAndNumber(ByVal asType As String, ByVal aiNumber As Integer) As Control
        ' Controls.Item with a string key matches the control's Name, so ("txt", 3) finds "txt3".
        ' The number is the field's index in aFieldDefinitions.
        Return pnlWork.Controls.Item(asType & CStr(aiNumber))
    End Function

    ''' <summary>
    ''' Lays the fields out: a label, then the input, then its buttons to the right, one column a
    ''' DisplayColumn.
    ''' </summary>
    Public Sub AlignControls()
        Dim i As Integer
        Dim liColumn As Integer
        Dim liLeft As Integer
        Dim liTop As Integer
        ' One running height per display column (ten columns). It is kept without the scroll
        ' offset so that rows stay put however the panel is scrolled.
        Dim aiTop(9) As Integer
        Dim fld As FieldDefinition
        Dim ctl As Control
        Dim ctlInput As Control
        Dim lsType As String

        For i = 0 To aFieldDefinitions.Count - 1
            fld = CType(aFieldDefinitions(i), FieldDefinition)
            ' Layout stops at the first field that has no label, which is the case before
            ' BuildControls has run.
            If GetControlByTypeAndNumber("lbl", i) Is Nothing Then Exit Sub
            ' DisplayColumn is clamped to 1..10 and made zero-based, so 0 or less lands in the
            ' first column and 12 in the last.
            liColumn = Math.Min(Math.Max(fld.DisplayColumn, 1), 10) - 1
            ' Each column is 380 pixels wide. AutoScrollPosition is zero or negative, so adding it
            ' converts to the scrolled panel's coordinates. For example, the second column with a
            ' horizontal scroll of -50 gives 8 + 380 - 50 = 338.
            liLeft = 8 + liColumn * 380 + pnlWork.AutoScrollPosition.X
            liTop = 8 + aiTop(liColumn) + pnlWork.AutoScrollPosition.Y
            ' The label sits 3 pixels lower than the input so that its text lines up with the
            ' input's text.
            GetControlByTypeAndNumber("lbl", i).Location = New Point(liLeft, liTop + 3)
            ctlInput = Nothing
            ' The first type found wins. An image field is therefore placed by its picture box
            ' rather than its text box. Every labelled field must have one of these four controls.
            For Each lsType In New String() {"chk", "cbo", "pic", "txt"}
                If ctlInput Is Nothing Then ctlInput = GetControlByTypeAndNumber(lsType, i)
            Next
            ' Labels get 110 pixels. Buttons start 2 pixels right of the input and take 22 pixels
            ' each (20 wide plus a 2-pixel gap), in this fixed order.
            ctlInput.Location = New Point(liLeft + 110, liTop)
            liLeft = ctlInput.Right + 2
            For Each lsType In New String() {"btnAddPic", "btnZoom", "btnReset", "btnExpand", "btnLookupDate", "btnAddItem", "btnLookup"}
                ctl = GetControlByTypeAndNumber(lsType, i)
                If Not ctl Is Nothing Then
                    ctl.SetBounds(liLeft, liTop, 20, 20)
                    liLeft = liLeft + 22
                End If
            Next
            ' The next row in this column starts below this input, allowing at least 20 pixels.
            ' With the 8 added above, the first row is at 8, a 20-high text box leaves 28, and the
            ' next row starts at 36.
            aiTop(liColumn) = liTop - pnlWork.AutoScrollPosition.Y + Math.Max(ctlInput.Height, 20)
        Next
    End Sub

    ''' <summary>
    ''' Empties every field and forgets images chosen and not saved.
    ''' </summary>
    Public Sub ClearForm()
        Dim i As Integer
        Dim loImage As FieldImage
        For i = 0 To aFieldDefinitions.Count - 1
            ' With an empty value, a check box is unchecked, a combo box is left with nothing
            ' selected, and an image field shows the no-picture icon.
            SetFieldValue(i, "")
        Next
        For Each loImage In aFieldImages
            ' Dropping the pending copy means a temp image chosen before the clear is not saved
            ' with the next item.
            loImage.CopyFromTempRequired = False
        Next
    End Sub

    ''' <summary>
    ''' Reads the item asName from the data file into dr; dr.Fields is empty when there is none.
    ''' </summary>
    Public Sub ReadData(ByVal asName As String)
        ' The data file is scanned from the start until a record with exactly this name is found.
        DataFileOpenRead()
        dr = New DataRecord
        dr.Fields = New ArrayList
        Do While Not EOF(hDataIn)
            ' Name matching is case-sensitive here, unlike the duplicate check in SaveChanges.
            If DataFileReadRecord(dr, "", "") And dr.Name = asName Then Exit Do
            ' Fields read from a non-matching record are discarded. If the loop ends without a
            ' match, dr.Fields is left empty.
            dr.Fields.Clear()
        Loop
        DataFileClose()
    End Sub

    ''' <summary>
    ''' Fills every field's control from dr, which ReadData fills, matching values to fields by the
    ''' field's Name.
    ''' </summary>
    Public Sub PutDataOnPage()
        Dim i As Integer
        For i = 0 To aFieldDefinitions.Count - 1
            SetFieldValue(i, GetFieldValue(dr, CType(aFieldDefinitions(i), FieldDefinition).Name))
        Next
    End Sub

    ''' <summary>
    ''' Puts a stored value into the field's control.
    ''' </summary>
    Private Sub SetFieldValue(ByVal aiField As Integer, ByVal asValue As String)
        Dim fld As FieldDefinition = CType(aFieldDefinitions(aiField), FieldDefinition)
        Dim cbo As ComboBox
        If fld.Type = "boolean" Then
            ' Any casing of "true" checks the box. Everything else, including "", unchecks it.
            CType(GetControlByTypeAndNumber("chk", aiField), CheckBox).Checked = (LCase(asValue) = "true")
        ElseIf fld.Type = "image" Then
            GetControlByTypeAndNumber("txt", aiField).Text = asValue
            ' The text box keeps the bare file name. The picture is loaded from the images folder
            ' beside the collection's .def file. An empty value gives a path ending in "\", which
            ' ShowImage treats as no picture.
            ShowImage(aiField, StripBackSlash(PathName(CurrentDatabasePath)) & "\images\" & asValue)
        ElseIf Not GetControlByTypeAndNumber("cbo", aiField) Is Nothing Then
            cbo = CType(GetControlByTypeAndNumber("cbo", aiField), ComboBox)
            ' FindStringExact gives -1 when the value is not in the list.
            cbo.SelectedIndex = cbo.FindStringExact(asValue)
            ' A stored value missing from the list is appended and selected so that it still
            ' shows. An empty value leaves nothing selected.
            If cbo.SelectedIndex = -1 And asValue <> "" Then cbo.SelectedIndex = cbo.Items.Add(asValue)
        Else
            GetControlByTypeAndNumber("txt", aiField).Text = asValue
        End If
    End Sub

    ''' <summary>
    ''' The value of a field as it is stored.
    ''' </summary>
    Private Function GetFieldValueFromPage(ByVal aiField As Integer) As String
        Dim ctl As Control = GetControlByTypeAndNumber("chk", aiField)
        ' A check box stores "True" or "False", which SetFieldValue reads back case-insensitively.
        If Not ctl Is Nothing Then Return CStr(CType(ctl, CheckBox).Checked)
        ctl = GetControlByTypeAndNumber("cbo", aiField)
        If Not ctl Is Nothing Then
            ' The "(none)" entry of a combo box stands for an empty value.
            If ctl.Text = "(none)" Then Return ""
            Return ctl.Text
        End If
        ' This is reached for all other fields, including image fields, whose text box holds the
        ' image's file name.
        Return GetControlByTypeAndNumber("txt", aiField).Text
    End Function

    ''' <summary>
    ''' Shows an image file in the field's picture (read through a stream, so the file is not
    ''' held open), or the no-picture image when there is no such file.
    ''' </summary>
    Private Sub ShowImage(ByVal aiField As Integer, ByVal asPath As String)
        Dim pic As PictureBox = CType(GetControlByTypeAndNumber("pic", aiField), PictureBox)
        ' Every call resets the picture to 100 by 100, stretched, which also undoes a zoom.
        pic.SizeMode = PictureBoxSizeMode.StretchImage
        pic.Width = 100
        pic.Height = 100
        ' A path ending in "\" comes from an empty file name and is shown as no picture.
        If Not asPath.EndsWith("\") And File.Exists(asPath) Then
            pic.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(asPath)))
        Else
            pic.Image = imgList100by100.Images(0) 'no-picture icon
        End If
    End Sub

    ''' <summary>
    ''' Fills the Reports menu with the titles of the [ReportN] sections; the others are hidden.
    ''' </summary>
    Public Sub SetupReportMenus()
        Dim i As Integer
        Dim loMenus() As MenuItem = ReportMenus()
        For i = 0 To loMenus.Length - 1
            ' Menu i shows the Title of section [Report(i+1)], so the twenty menus cover Report1
            ' to Report20. A menu whose title is empty is hidden.
            loMenus(i).Text = GetIniValue(CurrentDatabasePath, "Report" & CStr(i + 1), "Title", "")
            loMenus(i).Visible = (loMenus(i).Text <> "")
        Next
    End Sub

    Private Function ReportMenus() As MenuItem()
        ' The order matters: a menu's position plus one is the report number, both here and in the
        ' click handler of menus 11 to 20.
        Return New MenuItem() {mnuReports001, mnuReports002, mnuReports003, mnuReports004, mnuReports005, mnuReports006, mnuReports007, mnuReports008, mnuReports009, mnuReports010, _
            mnuReports011, mnuReports012, mnuReports013, mnuReports014, mnuReports015, mnuReports016, mnuReports017, mnuReports018, mnuReports019, mnuReports020}
    End Function
#End Region

#Region " Items "
    ''' <summary>
    ''' The mode is set first because the menus, status bar and form controls that follow all read
    ''' it. For example, "edit" shows as EDIT in the status bar.
    ''' </summary>
    Private Sub SetMode(ByVal asMode As String)
        mode = asMode
        Me.AdjustMenus()
        StatusBarPanel3.Text = UCase(mode)
        Me.EnableDisableFormControls()
    End Sub

    Public Sub EditItem()
        If lstItem.SelectedIndex = -1 Then Exit Sub
        ' LastName keeps the name as it was before editing, so SaveChanges can replace that record
        ' even if the ID field is renamed.
        LastName = CStr(lstItem.SelectedItem)
        SetMode("edit")
        Me.SetChangesMade(False)
        ' SelectNextControl, with tab stops only, nested controls and wrapping, focuses the first
        ' tab stop in the panel.
        pnlWork.SelectNextControl(pnlWork, True, True, True, True)
    End Sub

    ''' <summary>
    ''' Add mode on an empty page with each field's Defaults, or with the current values and an
    ''' empty ID when abCopy.
    ''' </summary>
    Public Sub AddItem(ByVal abCopy As Boolean)
        Dim i As Integer
        Dim fld As FieldDefinition
        SetMode("add")
        If abCopy Then
            ' A copy keeps every value except field 0, the item's name, which must be unique.
            SetFieldValue(0, "")
        Else
            ClearForm()
            For i = 0 To aFieldDefinitions.Count - 1
                fld = CType(aFieldDefinitions(i), FieldDefinition)
                If fld.Defaults <> "" Then SetFieldValue(i, fld.Defaults)
            Next
        End If
        ' A copy already counts as a change. A blank page with defaults does not count until
        ' something is typed.
        Me.SetChangesMade(abCopy)
        pnlWork.SelectNextControl(pnlWork, True, True, True, True)
    End Sub

    Public Sub DeleteItem()
        Dim liIndex As Integer = lstItem.SelectedIndex
        If liIndex = -1 Then Exit Sub
        If MsgBox("Delete " & LCase(ItemName) & " """ & CStr(lstItem.SelectedItem) & """?", MsgBoxStyle.YesNo, "Question") <> MsgBoxResult.Yes Then Exit Sub
        ' This is the same call SaveChanges uses to replace the record named by the first
        ' argument, here with no record in its place.
        DataFileWriteRecord(CStr(lstItem.SelectedItem), Nothing)
        LoadData()
        ' The cursor stays at the same position, or moves to the new last item. For example,
        ' deleting index 4 of 5 items gives Min(4, 3) = 3. An empty list gives -1, which
        ' SelectItem ignores.
        SelectItem(Math.Min(liIndex, lstItem.Items.Count - 1))
    End Sub

    ''' <summary>
    ''' Selects and shows the item at aiIndex, when there is one and no item is being edited.
    ''' </summary>
    Private Sub SelectItem(ByVal aiIndex As Integer)
        ' Navigation is refused while adding or editing, because a new selection redraws the page
        ' over the unsaved values.
        If mode <> "select" Or aiIndex < 0 Or aiIndex >= lstItem.Items.Count Then Exit Sub
        lstItem.SelectedIndex = aiIndex
    End Sub

    ''' <summary>
    ''' Applies the rule of the field being typed in, checks the page, copies chosen images into the
    ''' images folder, writes the item and reloads the list with it selected. Returns False, with a
    ''' message, when the item is refused.
    ''' </summary>
    Public Function SaveChanges(ByVal abCheckRequired As Boolean) As Boolean
        Dim i As Integer
        Dim fld As FieldDefinition
        Dim loRecord As New DataRecord
        Dim loImage As FieldImage
        ' Includes the trailing backslash, so file names are appended directly.
        Dim lsImages As String = StripBackSlash(PathName(CurrentDatabasePath)) & "\images\"
        Dim lsFile As String

        ' The focused field's Leave has not fired yet, so its formatting is applied here before
        ' any value is read.
        LeaveActiveField()
        If abCheckRequired Then
            For i = 0 To aFieldDefinitions.Count - 1
                fld = CType(aFieldDefinitions(i), FieldDefinition)
                ' A value of only spaces counts as missing.
                If fld.Required And Trim(GetFieldValueFromPage(i)) = "" Then
                    MsgBox(fld.DisplayName & " is required.", MsgBoxStyle.OkOnly, "Info")
                    Return False
                End If
            Next
        End If

        ' Field 0 holds the item's name. It is trimmed before the duplicate check and before it is
        ' stored.
        loRecord.Name = Trim(GetFieldValueFromPage(0))
        ' The file only needs scanning when adding or when the name changed. The match is
        ' case-insensitive.
        If mode = "add" Or loRecord.Name <> LastName Then
            Dim loOther As New DataRecord
            DataFileOpenRead()
            Do While Not EOF(hDataIn)
                ' While editing, the record whose name exactly equals LastName is the item itself
                ' and is skipped. For example, renaming "Apple" to "apple" is accepted, while
                ' "apple" is refused when a different item is named "APPLE".
                If DataFileReadRecord(loOther, "", "") And LCase(loOther.Name) = LCase(loRecord.Name) And (mode = "add" Or loOther.Name <> LastName) Then
                    ' The file is closed before returning so it is not left open.
                    DataFileClose()
                    MsgBox(CType(aFieldDefinitions(0), FieldDefinition).DisplayName & " """ & loRecord.Name & """ is already in use.", MsgBoxStyle.OkOnly, "Info")
                    Return False
                End If
            Loop
            DataFileClose()
        End If
        ' Puts the trimmed name back on the page.
        SetFieldValue(0, loRecord.Name)

        loRecord.Fields = New ArrayList
        For i = 0 To aFieldDefinitions.Count - 1
            fld = CType(aFieldDefinitions(i), FieldDefinition)
            If fld.Type = "image" Then
                loImage = CType(aFieldImages(fld.ImageIndex), FieldImage)
                If loImage.CopyFromTempRequired Then
                    ' Chosen images are renamed after the item and the field. Item "Lamp", field
                    ' "Photo" and a ".jpg" pick become "Lamp_Photo.jpg", copied from
                    ' "1tempimage.tmp" when ImageIndex is 0. An existing file of that name is
                    ' overwritten.
                    lsFile = loRecord.Name & "_" & fld.Name & loImage.Extension
                    File.Copy(lsImages & CStr(fld.ImageIndex + 1) & "tempimage.tmp", lsImages & lsFile, True)
                    File.Delete(lsImages & CStr(fld.ImageIndex + 1) & "tempimage.tmp")
                    ' Updating the text box makes the stored value the final file name rather than
                    ' the temp name.
                    GetControlByTypeAndNumber("txt", i).Text = lsFile
                    loImage.Filename = lsFile
                    loImage.CopyFromTempRequired = False
                End If
            End If
            ' Each field is stored as Name=value. Tabs become spaces, so no stored value holds a
            ' Tab, the character reports split their lines on.
            loRecord.Fields.Add(fld.Name & "=" & Replace(GetFieldValueFromPage(i), vbTab, " "))
        Next

        If mode = "add" Then
            ' An empty first argument means no existing record is replaced. Editing replaces the
            ' record saved under LastName.
            DataFileWriteRecord("", loRecord)
        Else
            DataFileWriteRecord(LastName, loRecord)
        End If
        ' Later saves in this session compare against the new name.
        LastName = loRecord.Name
        LoadData()
        ' IndexOf gives -1 when the current search no longer lists the item, which leaves nothing
        ' selected.
        lstItem.SelectedIndex = lstItem.Items.IndexOf(loRecord.Name)
        Return True
    End Function
#End Region

#Region " Field handlers "
    ''' <summary>
    ''' Applies the rule of the field that has the focus, as if it had been left.
    ''' </summary>
    Private Sub LeaveActiveField()
        Dim ctl As Control = Me.ActiveControl
        ' Only text boxes placed directly on the panel have a leave rule. Combo boxes and check
        ' boxes are skipped.
        If ctl Is Nothing OrElse Not ctl.Parent Is pnlWork OrElse Not TypeOf ctl Is TextBox Then Exit Sub
        ' The number in the control's name is the field's index in aFieldDefinitions.
        Select Case CType(aFieldDefinitions(GetControlNumber(ctl.Name)), FieldDefinition).Type
            Case "int"
                ' The handlers are called with an empty EventArgs, just as the Leave event would
                ' call them.
                ProcessFormatInteger(ctl, EventArgs.Empty)
            Case "money"
                ProcessFormatMoney(ctl, EventArgs.Empty)
            Case "date"
                ProcessDateTextbox(ctl, EventArgs.Empty)
            ' Text and image fields take no rule. Every other type goes through the general text
            ' box rule.
            Case "text", "image"
            Case Else
                ProcessGeneralTextbox(ctl, EventArgs.Empty)
        End Select
    End Sub

    Private Sub ProcessEnterTextbox(ByVal sender As Object, ByVal ev As EventArgs)
        ' The entry value is what ProcessChangesMade compares with. It also lets a leave handler
        ' see whether the field changed while it had focus.
        EnterTextboxValue = CType(sender, Control).Text
        SetStatusMessage(GetControlNumber(CType(sender, Control).Name))
    End Sub

    Private Sub ProcessChangesMade(ByVal sender As Object, ByVal ev As EventArgs)
        ' The flag is set at the first keystroke that differs from the entry value and stays set
        ' even if the text is typed back.
        If CType(sender, Control).Text <> EnterTextboxValue Then Me.SetChangesMade(True)
    End Sub

    Private Sub ProcessCheckboxChanged(ByVal sender As Object, ByVal ev As EventArgs)
        ' Changes are ignored in select mode, so loading an item for viewing does not mark the
        ' page changed.
        If mode = "add" Or mode = "edit" Then Me.SetChangesMade(True)
    End Sub

    ''' <summary>
    ''' A click on a check box's label toggles the check box, when it can be changed.
    ''' </summary>
    Private Sub ProcessLabelClick(ByVal sender As Object, ByVal ev As EventArgs)
        ' The label shares its number with the check box. This relies on the handler being
        ' attached only to labels of boolean fields, which have a chk control.
        Dim chk As CheckBox = CType(GetControlByTypeAndNumber("chk", GetControlNumber(CType(sender, Control).Name)), CheckBox)
        If chk.Enabled Then chk.Checked = Not chk.Checked
    End Sub

    ''' <summary>
    ''' F3 opens the notes, the multiple lookup or the list of a single lookup; Ins on a single
    ''' lookup adds an item to its list.
    ''' </summary>
    Private Sub ProcessKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim iThisControlNumber As Integer = GetControlNumber(CType(sender, Control).Name)
        Dim fd As FieldDefinition = CType(aFieldDefinitions(iThisControlNumber), FieldDefinition)
        ' F3 and Ins do nothing while only browsing.
        If mode = "select" Then Exit Sub
        If e.KeyCode = Keys.F3 Then
            If fd.Type = "text" Then
                ' The button is passed as the sender because the button handlers take the field
                ' number from the sender's name.
                ProcessBigTextboxExpand(GetControlByTypeAndNumber("btnExpand", iThisControlNumber), e)
            ElseIf fd.Lookup And fd.AllowMultiple Then
                ProcessLookupButton(GetControlByTypeAndNumber("btnLookup", iThisControlNumber), e)
            ElseIf fd.Lookup Then
                Dim TextboxValue As String = CType(sender, Control).Text
                Dim fLookup As New frmSelectLookup
                fLookup.ReturnToControl = CType(sender, Control)
                fLookup.DataName = fd.Name
                fLookup.DisplayName = fd.DisplayName
                fLookup.Text = "Select " & fd.DisplayName
                fLookup.ShowDialog()
                ' The text is compared after the dialog closes, so only a changed value marks the
                ' page.
                If TextboxValue <> CType(sender, Control).Text Then Me.SetChangesMade(True)
            End If
        ElseIf e.KeyCode = Keys.Insert And fd.Lookup And Not fd.AllowMultiple Then
            ProcessAddItemButton(GetControlByTypeAndNumber("btnAddItem", iThisControlNumber), e)
        End If
    End Sub

    Private Sub ProcessDateKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F3 And mode <> "select" Then
            ProcessLookupDateButton(GetControlByTypeAndNumber("btnLookupDate", GetControlNumber(CType(sender, Control).Name)), e)
        End If
    End Sub

    Private Sub ProcessEnterCombo(ByVal sender As Object, ByVal ev As EventArgs)
        ' Combo boxes use the same entry snapshot as text boxes, so ProcessComboChangesMade can
        ' compare against it.
        ProcessEnterTextbox(sender, ev)
    End Sub

    Private Sub ProcessEnterCheckbox(ByVal sender As Object, ByVal ev As EventArgs)
        SetStatusMessage(GetControlNumber(CType(sender, Control).Name))
    End Sub

    Private Sub ProcessComboChangesMade(ByVal sender As Object, ByVal ev As EventArgs)
        ProcessChangesMade(sender, ev)
    End Sub

    ''' <summary>
    ''' Adds a value to a single lookup's list through frmItemMaint and selects it.
    ''' </summary>
    Private Sub ProcessAddItemButton(ByVal sender As Object, ByVal ev As EventArgs)
        Dim iThisControlNumber As Integer = GetControlNumber(CType(sender, Control).Name)
        Dim fd As FieldDefinition = CType(aFieldDefinitions(iThisControlNumber), FieldDefinition)
        Dim fItemMaint As New frmItemMaint
        Dim cbo As ComboBox
        fItemMaint.mode = "add"
        fItemMaint.DataName = fd.Name
        fItemMaint.lblItem.Text = "Description"
        fItemMaint.Text = "Add New " & fd.DisplayName
        ' LastItemAdded is cleared first, so a non-empty value after the dialog means this dialog
        ' added an item.
        LastItemAdded = ""
        fItemMaint.ShowDialog()
        If LastItemAdded <> "" Then
            ' The list is reloaded before the new entry is selected by exact text.
            RepopulateCombo(fd.Name, False)
            cbo = CType(GetControlByTypeAndNumber("cbo", iThisControlNumber), ComboBox)
            cbo.SelectedIndex = cbo.FindStringExact(LastItemAdded)
            Me.SetChangesMade(True)
        End If
    End Sub

    ''' <summary>
    ''' Takes an image file from OpenFileDialog1 into the field's temp file and shows it; it is
    ''' copied to the images folder on save. Only in add or edit mode.
    ''' </summary>
    Private Sub ProcessLookupImageButton(ByVal sender As Object, ByVal ev As EventArgs)
        Dim iThisControlNumber As Integer = GetControlNumber(CType(sender, Control).Name)
        Dim fd As FieldDefinition = CType(aFieldDefinitions(iThisControlNumber), FieldDefinition)
        Dim loImage As FieldImage = CType(aFieldImages(fd.ImageIndex), FieldImage)
        Dim lsImages As String = StripBackSlash(PathName(CurrentDatabasePath)) & "\images"
        ' Each image field has its own temp file, e.g. ImageIndex 1 uses "images\2tempimage.tmp".
        ' SaveChanges copies from this same name.
        Dim lsTemp As String = lsImages & "\" & CStr(fd.ImageIndex + 1) & "tempimage.tmp"
        If mode = "select" Then Exit Sub
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' CreateDirectory does nothing when the folder already exists.
        Directory.CreateDirectory(lsImages)
        ' Overwriting lets a second pick replace the first before saving.
        File.Copy(OpenFileDialog1.FileName, lsTemp, True)
        ShowImage(iThisControlNumber, lsTemp)
        GetControlByTypeAndNumber("txt", iThisControlNumber).Text = Path.GetFileName(lsTemp)
        ' The temp file ends in .tmp, so the original extension is kept to name the saved file.
        loImage.Extension = Path.GetExtension(OpenFileDialog1.FileName)
        loImage.CopyFromTempRequired = True
        Me.SetChangesMade(True)
    End Sub

    ''' <summary>
    ''' Shows the picture at its own size, or again at 100 by 100.
    ''' </summary>
    Private Sub ProcessZoomImageButton(ByVal sender As Object, ByVal ev As EventArgs)
        Dim pic As PictureBox = CType(GetControlByTypeAndNumber("pic", GetControlNumber(CType(sender, Control).Name)), PictureBox)
        If pic.Image Is Nothing Then Exit Sub
        ' 100 by 100 is the size ShowImage sets, so that size switches to the image's own pixel
        ' size and any other size goes back.
        If pic.Width = 100 And pic.Height = 100 Then
            pic.Size = pic.Image.Size
        Else
            pic.Size = New Size(100, 100)
        End If
        ' A new width moves the field's buttons and a new height moves the rows below, so the
        ' whole layout is redone.
        AlignControls()
    End Sub

    Private Sub ProcessResetImageButton(ByVal sender As Object, ByVal ev As EventArgs)
        Dim iThisControlNumber As Integer = GetControlNumber(CType(sender, Control).Name)
        ' An empty value empties the file name and shows the no-picture icon at 100 by 100.
        SetFieldValue(iThisControlNumber, "")
        ' Any picked but unsaved picture is no longer copied on save.
        CType(aFieldImages(CType(aFieldDefinitions(iThisControlNumber), FieldDefinition).ImageIndex), FieldImage).CopyFromTempRequired = False
        AlignControls()
        Me.SetChangesMade(True)
    End Sub
#End Region

#Region " Form and list events "
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Buttons are chosen by position. Indexes 5, 10 and 13 do nothing here.
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 0
                AddItem(False)
            Case 1
                EditItem()
            Case 2
                DeleteItem()
            Case 3
                AddItem(True)
            Case 4
                ' Sends the detailed report of the selected item straight to the printer, without
                ' a preview.
                Report(Nothing, 0, True)
            Case 6
                SelectItem(0)
            Case 7
                SelectItem(lstItem.SelectedIndex - 1)
            Case 8
                SelectItem(lstItem.SelectedIndex + 1)
            Case 9
                SelectItem(lstItem.Items.Count - 1)
            Case 11
                ' The toolbar reuses the form's key handling for F10 and Escape.
                frmMain2_KeyDown(Me, New KeyEventArgs(Keys.F10))
            Case 12
                frmMain2_KeyDown(Me, New KeyEventArgs(Keys.Escape))
            Case 14
                ' Refreshing is only done while browsing, so unsaved work is not redrawn away.
                If mode = "select" Then LoadData()
        End Select
    End Sub

    Private Sub lstItem_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstItem.SelectedIndexChanged
        ' Every selection change redraws the page and updates the toolbar.
        DrawPage()
        EnableDisableToolbarButtons()
    End Sub

    Private Sub lstItem_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstItem.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                EditItem()
            Case Keys.Insert
                AddItem(False)
            Case Keys.Delete
                DeleteItem()
        End Select
    End Sub

    Private Sub mnuFirstItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFirstItem.Click
        SelectItem(0)
    End Sub

    Private Sub mnuPreviousItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPreviousItem.Click
        SelectItem(lstItem.SelectedIndex - 1)
    End Sub

    Private Sub mnuNextItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNextItem.Click
        SelectItem(lstItem.SelectedIndex + 1)
    End Sub

    Private Sub mnuLastItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuLastItem.Click
        SelectItem(lstItem.Items.Count - 1)
    End Sub

    Private Sub frmMain2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The bounds are saved only in the normal state, so a maximized window keeps its last
        ' normal bounds. A minimized window is saved as "normal".
        If Me.WindowState = FormWindowState.Normal Then
            SaveSettingToFile(REGAPP, "Settings", "frmMain2.top", CStr(Me.Top))
            SaveSettingToFile(REGAPP, "Settings", "frmMain2.left", CStr(Me.Left))
            SaveSettingToFile(REGAPP, "Settings", "frmMain2.height", CStr(Me.Height))
            SaveSettingToFile(REGAPP, "Settings", "frmMain2.width", CStr(Me.Width))
        End If
        SaveSettingToFile(REGAPP, "Settings", "frmMain2.windowstate", If(Me.WindowState = FormWindowState.Maximized, "maximized", "normal"))
    End Sub
#End Region

#Region " Menus "
    Private Sub mnuOpenDb_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpenDb.Click
        Dim loOpen As New OpenFileDialog
        loOpen.Filter = "Collections (*.def)|*.def"
        If loOpen.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' The collection is shown only when its definition file loaded.
        If LoadDefinitionFile(loOpen.FileName) Then OpenCollection()
    End Sub

    Private Sub mnuSelectPrinter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSelectPrinter.Click
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub mnuFindAnything_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFindAnything.Click
        Dim lsValue As String = InputBox("Find " & LCase(PluralItemName) & " holding:", "Find anything")
        If lsValue = "" Then Exit Sub
        ' The search field name "*" with the typed value is the search LoadData and Report read.
        ' mnuClearSearch_Click empties both.
        FindDataname = "*"
        FindDatavalue = lsValue
        LoadData()
    End Sub

    Private Sub mnuFindDialog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFindDialog.Click
        Dim fFind As New frmFind
        If fFind.ShowDialog() = DialogResult.OK Then LoadData()
    End Sub

    Private Sub mnuClearSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuClearSearch.Click
        FindDataname = ""
        FindDatavalue = ""
        LoadData()
    End Sub

    Private Sub mnuDetailedReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDetailedReport.Click
        Report(PrintPreviewDialog1, 0, False)
    End Sub

    Private Sub mnuReports011_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuReports011.Click, mnuReports012.Click, mnuReports013.Click, mnuReports014.Click, mnuReports015.Click, mnuReports016.Click, mnuReports017.Click, mnuReports018.Click, mnuReports019.Click, mnuReports020.Click
        ' Only menus 11 to 20 use this handler. The menu's position plus one is the report number,
        ' so mnuReports013 is at 12 and gives report 13.
        Report(PrintPreviewDialog1, Array.IndexOf(ReportMenus(), sender) + 1, False)
    End Sub

    Private Sub mnuBackup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuBackup.Click
        Dim fBackup As New frmBackup
        fBackup.ShowDialog()
    End Sub

    Private Sub mnuRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRestore.Click
        Dim fRestore As New frmRestore
        fRestore.ofrmMain2 = Me
        fRestore.ShowDialog()
    End Sub

    Private Sub mnuRebuildIndex_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRebuildIndex.Click
        ' The search is dropped before the index is rebuilt and the list reloaded.
        FindDataname = ""
        FindDatavalue = ""
        BuildIndexFile()
        LoadData()
    End Sub

    Private Sub mnuEditDefFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditDefFile.Click
        ShellOpen(CurrentDatabasePath)
    End Sub

    Private Sub mnuStartOver_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuStartOver.Click
        ' The collection's files are named after CollectionType, i.e. "<CollectionType>data.txt"
        ' and "<CollectionType>index.txt" in the .def file's folder.
        Dim lsFiles As String = StripBackSlash(PathName(CurrentDatabasePath)) & "\" & CollectionType
        If MsgBox("Delete every " & LCase(ItemName) & " of this collection?", MsgBoxStyle.YesNo, "Question") <> MsgBoxResult.Yes Then Exit Sub
        File.Delete(lsFiles & "data.txt")
        File.Delete(lsFiles & "index.txt")
        ' Reuses the clear-search handler to reset the search and reload the now empty list.
        mnuClearSearch_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Asks for the password twice and keeps it in the .def; an empty password, once confirmed,
    ''' removes it. The InputBox gives "" for Cancel, so Cancel in either box changes nothing.
    ''' </summary>
    Private Sub mnuSetPassword_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSetPassword.Click
        Dim lsPassword As String = InputBox("New password (empty for none):", "Set password")
        Dim lsAgain As String
        If lsPassword = "" Then
            ' With no password stored, nothing is asked. With one stored, only a Yes goes on to
            ' save the empty value.
            If GetIniValue(CurrentDatabasePath, "Collection", "Password", "") = "" OrElse MsgBox("Remove the password?", MsgBoxStyle.YesNo, "Question") <> MsgBoxResult.Yes Then Exit Sub
        Else
            lsAgain = InputBox("The password again:", "Set password")
            If lsAgain = "" Then Exit Sub
            If lsAgain <> lsPassword Then
                MsgBox("The two passwords differ.", MsgBoxStyle.OkOnly, "Info")
                Exit Sub
            End If
        End If
        SaveIniValue(CurrentDatabasePath, "Collection", "Password", lsPassword)
    End Sub

    Private Sub mnuSetupItems_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSetupItems.Click
        Dim fSetupItems As New frmSetupItems
        fSetupItems.ofrmMain2 = Me
        fSetupItems.ShowDialog()
    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpContents.Click
        ShellOpen(Path.Combine(Application.StartupPath, "Collect.htm"))
    End Sub

    Private Sub mnuDebug_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDebug.Click
        mnuDebug.Checked = Not mnuDebug.Checked
        timerDebug.Enabled = mnuDebug.Checked
    End Sub

    Private Sub timerDebug_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timerDebug.Tick
        ' The debug counters fo and fc are shown on each tick while the Debug menu is checked.
        StatusBarPanel2.Text = "File opens: " & CStr(fo) & "  closes: " & CStr(fc)
    End Sub

    ''' <summary>
    ''' Adds the number of items asked for, with random values that fit each field's type.
    ''' </summary>
    Private Sub mnuCreateRandomData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCreateRandomData.Click
        ' Val gives 0 for Cancel or for text that is not a number, and then no items are made.
        Dim liCount As Integer = CInt(Val(InputBox("How many " & LCase(PluralItemName) & "?", "Create random data", "10")))
        Dim loNames As New Hashtable
        Dim loRecord As New DataRecord
        Dim loList As ArrayList
        Dim fld As FieldDefinition
        Dim lsValue As String
        Dim i As Integer
        Dim n As Integer

        ' Existing names are collected in lowercase so that new names never equal an existing one,
        ' whatever its case.
        DataFileOpenRead()
        Do While Not EOF(hDataIn)
            If DataFileReadRecord(loRecord, "", "") Then loNames(LCase(loRecord.Name)) = True
        Loop
        DataFileClose()

        Randomize()
        For i = 1 To liCount
            loRecord = New DataRecord
            loRecord.Fields = New ArrayList
            For n = 0 To aFieldDefinitions.Count - 1
                fld = CType(aFieldDefinitions(n), FieldDefinition)
                lsValue = ""
                Select Case fld.Type
                    Case "boolean"
                        ' CStr of a Boolean gives "True" or "False", as GetFieldValueFromPage
                        ' stores a check box.
                        lsValue = CStr(Rnd() < 0.5)
                    Case "money"
                        ' Int(Rnd() * 100000) is 0 to 99999. Divided by 100 it gives an amount
                        ' from 0.00 to 999.99 in currency format.
                        lsValue = Format(Int(Rnd() * 100000) / 100, "c")
                    Case "int"
                        ' The number has at most Min(Len, 4) digits. Len 6 gives 0 to 9999, and
                        ' Len 2 gives 0 to 99.
                        lsValue = CStr(Int(Rnd() * 10 ^ Math.Min(fld.Len, 4)))
                    Case "date"
                        ' A date within the last 3650 days, in short date format.
                        lsValue = Format(Today.AddDays(-Int(Rnd() * 3650)), "d")
                    Case "text"
                        lsValue = RandomWord(8) & " " & RandomWord(6) & " " & RandomWord(7)
                    Case "image"
                    Case Else
                        If fld.Lookup Then
                            loList = ReadLookupFile(fld.Name)
                            ' An empty lookup list leaves the value empty.
                            If loList.Count > 0 Then lsValue = CStr(loList(Int(Rnd() * loList.Count)))
                        ElseIf n = 0 Then
                            ' The name field is retried until it is unused, then reserved so that
                            ' later items in this run avoid it too.
                            Do
                                lsValue = RandomWord(Math.Min(fld.Len, 8))
                            Loop While loNames.ContainsKey(LCase(lsValue))
                            loNames(LCase(lsValue)) = True
                        Else
                            lsValue = RandomWord(Math.Min(fld.Len, 8))
                        End If
                        ' Upper case also applies to values taken from a lookup list.
                        If fld.UpperCase Then lsValue = UCase(lsValue)
                End Select
                ' Field 0 doubles as the record's name, as in SaveChanges.
                If n = 0 Then loRecord.Name = lsValue
                loRecord.Fields.Add(fld.Name & "=" & lsValue)
            Next
            DataFileWriteRecord("", loRecord)
        Next
        LoadData()
    End Sub

    Private Function RandomWord(ByVal aiLength As Integer) As String
        Dim lsWord As String = ""
        Do While Len(lsWord) < aiLength
            ' Rnd() is below 1, so the offset is 0 to 25, giving the letters a to z.
            lsWord = lsWord & Chr(Asc("a") + Int(Rnd() * 26))
        Loop
        ' ProperCase capitalizes the first letter, so a word looks like "Qzmfe".
        Return StrConv(lsWord, VbStrConv.ProperCase)
    End Function
#End Region

#Region " Reports "
    ''' <summary>
    ''' Lays out report aiReport (0 is the detailed report, 1 to 20 the [ReportN] sections) for the
    ''' items of the current search, or the selected item only, and previews it in aoPreview, or
    ''' prints it on the chosen printer when aoPreview is Nothing.
    ''' </summary>
    Public Sub Report(ByVal aoPreview As PrintPreviewDialog, ByVal aiReport As Integer, ByVal abCurrentOnly As Boolean)
        ' The detailed report reads SortBy from section [Report0].
        Dim lsSection As String = "Report" & CStr(aiReport)
        Dim lsSortBy As String = GetIniValue(CurrentDatabasePath, lsSection, "SortBy", "")
        Dim laFields As New ArrayList
        Dim laRecords As New ArrayList
        Dim loRecord As DataRecord
        Dim fld As FieldDefinition
        Dim lsName As String
        Dim lsLine As String

        ReportLines = New ArrayList
        If aiReport = 0 Then
            ReportLines.Add("Detailed report")
            ' The detailed report uses every field in definition order.
            laFields.AddRange(aFieldDefinitions)
        Else
            ReportLines.Add(GetIniValue(CurrentDatabasePath, lsSection, "Title", ""))
            ' Names in the Fields list are trimmed and matched case-insensitively. Unknown names
            ' are skipped, and a name listed twice gives two columns.
            For Each lsName In Split(GetIniValue(CurrentDatabasePath, lsSection, "Fields", ""), ",")
                For Each fld In aFieldDefinitions
                    If LCase(fld.Name) = LCase(Trim(lsName)) Then laFields.Add(fld)
                Next
            Next
        End If

        DataFileOpenRead()
        Do While Not EOF(hDataIn)
            loRecord = New DataRecord
            ' Only records that match the current search are read.
            If DataFileReadRecord(loRecord, FindDataname, FindDatavalue) Then
                ' With abCurrentOnly, only the record named like the selected list item is kept.
                If Not abCurrentOnly Or loRecord.Name = CStr(lstItem.SelectedItem) Then
                    ' The key is computed before sorting so that numbers and dates compare in
                    ' order as text.
                    loRecord.SortKey = ReportSortKey(loRecord, lsSortBy)
                    laRecords.Add(loRecord)
                End If
            End If
        Loop
        DataFileClose()
        If aiReport > 0 Then
            ' With no sort field the items keep their order in the data file.
            If lsSortBy <> "" Then laRecords.Sort()
            lsLine = ""
            For Each fld In laFields
                ' The heading row joins the display names with Tabs. Mid(lsLine, 2) drops the
                ' leading Tab.
                lsLine = lsLine & vbTab & fld.DisplayName
            Next
            ReportLines.Add(Mid(lsLine, 2))
        End If
        For Each loRecord In laRecords
            lsLine = ""
            For Each fld In laFields
                If aiReport = 0 Then
                    ' The detailed report prints one "Name: value" line per field and a blank line
                    ' after each item. Line breaks inside a value become spaces so the value stays
                    ' on one printed line.
                    ReportLines.Add(fld.DisplayName & ": " & Replace(GetFieldValue(loRecord, fld.Name), vbCrLf, " "))
                Else
                    lsLine = lsLine & vbTab & Replace(GetFieldValue(loRecord, fld.Name), vbCrLf, " ")
                End If
            Next
            If aiReport = 0 Then ReportLines.Add("") Else ReportLines.Add(Mid(lsLine, 2))
        Next

        Dim loDocument As New PrintDocument
        loDocument.DocumentName = CStr(ReportLines(0))
        ' Uses the printer chosen through mnuSelectPrinter.
        loDocument.PrinterSettings = PrintDialog1.PrinterSettings
        AddHandler loDocument.BeginPrint, AddressOf ReportBeginPrint
        AddHandler loDocument.PrintPage, AddressOf ReportPrintPage
        If aoPreview Is Nothing Then
            loDocument.Print()
        Else
            aoPreview.Document = loDocument
            aoPreview.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The value of the field asName as it sorts as text: money and int fields by their value,
    ''' date fields by their date, other fields as they are stored.
    ''' </summary>
    Private Function ReportSortKey(ByVal adr As DataRecord, ByVal asName As String) As String
        Dim lsValue As String = GetFieldValue(adr, asName)
        Dim fld As FieldDefinition
        For Each fld In aFieldDefinitions
            If LCase(fld.Name) = LCase(asName) Then
                Select Case fld.Type
                    Case "money", "int"
                        ' Shifted so that negative values sort before positive ones too.
                        Return Format(CDec(Val(StripAlpha(lsValue))) + 1000000000000000D, "00000000000000000.00")
                    Case "date"
                        ' yyyyMMdd sorts by date as text. A value that is not a date sorts first.
                        If IsDate(lsValue) Then Return Format(CDate(lsValue), "yyyyMMdd")
                        Return ""
                End Select
            End If
        Next
        ' Text fields and names matching no field sort by their stored value.
        Return lsValue
    End Function

    Private Sub ReportBeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        ReportLine = 0
    End Sub

    ''' <summary>
    ''' Draws as many report lines as fit on the page, each column in an equal share of the width
    ''' (cut short to fit: Mono prints no text drawn into a rectangle or a clip).
    ''' </summary>
    Private Sub ReportPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim loTitleFont As New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)
        Dim loLineFont As New Font(FontFamily.GenericSansSerif, 10)
        Dim loFont As Font
        Dim lsColumns() As String
        Dim lsText As String
        Dim liTop As Single = e.MarginBounds.Top
        Dim liWidth As Single
        Dim i As Integer
        Do While ReportLine < ReportLines.Count
            loFont = If(ReportLine = 0, loTitleFont, loLineFont)
            ' A line that would cross the bottom margin is left for the next page.
            If liTop + loFont.GetHeight(e.Graphics) > e.MarginBounds.Bottom Then Exit Do
            lsColumns = Split(CStr(ReportLines(ReportLine)), vbTab)
            ' Each line is split into equal columns. Three columns in a 650-wide margin get about
            ' 216.7 each.
            liWidth = e.MarginBounds.Width / lsColumns.Length
            For i = 0 To lsColumns.Length - 1
                lsText = lsColumns(i)
                ' The text is shortened one character at a time until it fits, always keeping at
                ' least one character.
                Do While Len(lsText) > 1 And e.Graphics.MeasureString(lsText, loFont).Width > liWidth
                    lsText = Mid(lsText, 1, Len(lsText) - 1)
                Loop
                e.Graphics.DrawString(lsText, loFont, Brushes.Black, e.MarginBounds.Left + i * liWidth, liTop)
            Next
            ' Lines are spaced at 1.2 times the font height.
            liTop = liTop + loFont.GetHeight(e.Graphics) * 1.2
            ReportLine = ReportLine + 1
        Loop
        ' Another page is asked for while lines remain, and ReportLine carries the position to it.
        e.HasMorePages = ReportLine < ReportLines.Count
    End Sub
#End Region

End Class

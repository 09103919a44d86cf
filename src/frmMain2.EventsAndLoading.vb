' Handles events from the dynamically built field controls, the menu and keyboard commands, and
' the loading of the item list for the main form. Each field control carries a number in its name,
' which GetControlNumber extracts and which indexes aFieldDefinitions. Lookup buttons use the same
' number to find their partner "txt" textbox in pnlWork. The textbox handlers reformat the text
' and compare it with EnterTextboxValue to raise the changes-made flag. On loading, InitialLoad
' sets the captions and calls LoadData, which fills lstItem from a filtered scan of the data file
' or from the index file (built by BuildIndexFile when missing), then DrawPage shows the selected
' item.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class frmMain2
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Opens a single- or multi-select lookup dialog for the field whose picture box was clicked,
	''' and writes the choice into the textbox that shares the picture box's control number; a
	''' textbox with that number and a "txt" name prefix must exist in pnlWork.
	''' </summary>
	Private Sub ProcessLookupButton(ByVal sender As Object, ByVal ev As EventArgs)
		' locate the proper textbox
		Dim tb As TextBox
		Dim i As Integer
		Dim iThisControlNumber As Integer
		Dim LookupButton As PictureBox
		LookupButton = CType(sender, PictureBox)
		
		iThisControlNumber = GetControlNumber(LookupButton.Name)
		Dim fd As FieldDefinition
		fd = CType(aFieldDefinitions.Item(iThisControlNumber), FieldDefinition)
		For i = 0 To pnlWork.Controls.Count - 1
			If GetControlNumber(pnlWork.Controls.Item(i).Name) = iThisControlNumber Then
				If Mid(pnlWork.Controls.Item(i).Name, 1, 3) = "txt" Then
					tb = CType(pnlWork.Controls.Item(i), TextBox)
					Exit For
				End If
			End If
		Next i
		Dim TextboxValue As String
		' The text is captured before the dialog so that a change written back through
		' ReturnToControl can be detected afterwards.
		TextboxValue = tb.Text
		
		' Multi-select fields seed the dialog with the textbox's current text as the already
		' selected items; single-select fields start from nothing.
		If fd.AllowMultiple = True Then
			Dim fMultiSelectLookup As New frmMultiSelectLookup
			fMultiSelectLookup.Text = "Select " & fd.PluralName
			fMultiSelectLookup.SelectedItems = tb.Text
			fMultiSelectLookup.ReturnToControl = tb
			
			fMultiSelectLookup.DataName = fd.Name
			fMultiSelectLookup.DisplayDataName = fd.DisplayName
			
			fMultiSelectLookup.ShowDialog()
		Else
			Dim fLookup As New frmSelectLookup
			fLookup.ReturnToControl = tb
			fLookup.DataName = fd.Name
			fLookup.DisplayName = fd.DisplayName
			fLookup.Text = "Select " & fd.DisplayName
			fLookup.ShowDialog()
		End If
		' Only a real difference in the text marks the record as changed, so cancelling the dialog
		' leaves the flag alone.
		If TextboxValue <> tb.Text Then
			Me.SetChangesMade(True)
		End If
	End Sub
	
	''' <summary>
	''' Rewrites the textbox as a whole number whose pattern is as many "#" digits as the field's
	''' Len.
	''' </summary>
	Private Sub ProcessFormatInteger(ByVal sender As Object, ByVal ev As EventArgs)
		Dim tb As TextBox
		Dim i As Integer
		Dim iThisControlNumber As Integer
		tb = CType(sender, TextBox)
		iThisControlNumber = GetControlNumber(tb.Name)
		Dim fd As FieldDefinition
		fd = CType(aFieldDefinitions.Item(iThisControlNumber), FieldDefinition)
		Dim FormatString As String
		' For example, Len 3 gives "###", so "12.7xyz" becomes Val 12.7 and then "13"; under .NET
		' custom formatting a zero value with an all-"#" pattern gives an empty string.
		For i = 1 To fd.Len
			FormatString = FormatString & "#"
		Next i
		tb.Text = Format(Val(tb.Text), FormatString)
		' EnterTextboxValue is set elsewhere and holds the text from before editing, so
		' reformatting alone can also count as a change.
		If EnterTextboxValue <> tb.Text Then
			Me.SetChangesMade(True)
		End If
	End Sub
	
	''' <summary>
	''' Opens the calendar for a date field and lets it write the picked date into the field's
	''' textbox, flagging a change if the text differs afterwards.
	''' </summary>
	Private Sub ProcessLookupDateButton(ByVal sender As Object, ByVal ev As EventArgs)
		' locate the proper textbox
		Dim tb As TextBox
		Dim i As Integer
		Dim iThisControlNumber As Integer
		Dim LookupDateButton As PictureBox
		LookupDateButton = CType(sender, PictureBox)
		iThisControlNumber = GetControlNumber(LookupDateButton.Name)
		
		Dim fd As FieldDefinition
		fd = CType(aFieldDefinitions.Item(iThisControlNumber), FieldDefinition)
		Dim TextboxValue As String
		For i = 0 To pnlWork.Controls.Count - 1
			If GetControlNumber(pnlWork.Controls.Item(i).Name) = iThisControlNumber Then
				If Mid(pnlWork.Controls.Item(i).Name, 1, 3) = "txt" Then
					tb = CType(pnlWork.Controls.Item(i), TextBox)
					Exit For
				End If
			End If
		Next i
		TextboxValue = tb.Text
		
		Dim fCalendar As New frmCalendar
		' The title gains " Date" only when the display name lacks "date" in any case, e.g.
		' "Birth" becomes "Birth Date" but "Due date" is kept as is.
		If InStr(LCase(fd.DisplayName), "date") = 0 Then
			fCalendar.Text = Trim(fd.DisplayName) & " Date"
		Else
			fCalendar.Text = fd.DisplayName
		End If
		' The calendar's target is fetched by type and number rather than from the loop, but both
		' look up the same "txt" control number.
		fCalendar.ControlToUpdate = CType(GetControlByTypeAndNumber("txt", iThisControlNumber), TextBox)
		
		fCalendar.ShowDialog()
		
		If TextboxValue <> tb.Text Then
			Me.SetChangesMade(True)
		End If
	End Sub
	
	''' <summary>
	''' Copies the field's text into the notes dialog for editing in a larger window and hands the
	''' dialog the textbox and this form so it can write the text back.
	''' </summary>
	Private Sub ProcessBigTextboxExpand(ByVal sender As Object, ByVal ev As EventArgs)
		' locate and fill the notes screen with the proper information
		Dim tb As TextBox
		Dim fNotes As frmNotes
		Dim pni As PictureBox
		Dim iThisControlNumber As Integer
		pni = CType(sender, PictureBox)
		iThisControlNumber = GetControlNumber(pni.Name)
		tb = CType(GetControlByTypeAndNumber("txt", iThisControlNumber), TextBox)
		Dim fd As FieldDefinition
		fd = CType(aFieldDefinitions.Item(iThisControlNumber), FieldDefinition)
		
		LastItemAdded = ""
		
		fNotes = New frmNotes
		fNotes.TextBox1.Text = tb.Text
		fNotes.Text = fd.DisplayName
		fNotes.oTextbox = tb
		fNotes.ofrmMain2 = Me
		fNotes.ShowDialog()
		' The record is marked changed after the dialog closes whether or not the text was
		' altered.
		Me.SetChangesMade(True)
	End Sub
	
	Private Sub ProcessGeneralTextbox(ByVal sender As Object, ByVal ev As EventArgs)
		Dim tb As TextBox
		Dim iThisControlNumber As Integer
		tb = CType(sender, TextBox)
		iThisControlNumber = GetControlNumber(tb.Name)
		Dim fd As FieldDefinition
		fd = CType(aFieldDefinitions.Item(iThisControlNumber), FieldDefinition)
		' Fields defined as upper case are forced to capitals before the change check, so changing
		' only the case of a letter in such a field is not a change.
		If fd.UpperCase = True Then
			tb.Text = UCase(tb.Text)
		End If
		If EnterTextboxValue <> tb.Text Then
			Me.SetChangesMade(True)
		End If
	End Sub
	
	Private Sub ProcessDateTextbox(ByVal sender As Object, ByVal ev As EventArgs)
		Dim tb As TextBox
		Dim iThisControlNumber As Integer
		tb = CType(sender, TextBox)
		iThisControlNumber = GetControlNumber(tb.Name)
		Dim fd As FieldDefinition
		fd = CType(aFieldDefinitions.Item(iThisControlNumber), FieldDefinition)
		' Non-empty text is parsed by CDate and rewritten in the culture's short date pattern "d";
		' text that will not parse is emptied, and empty text is left as it is.
		If tb.Text <> "" Then
			Try
				tb.Text = Format(CDate(tb.Text), "d")
			Catch ex As Exception
				tb.Text = ""
			End Try
		End If
		If tb.Text <> EnterTextboxValue Then
			Me.SetChangesMade(True)
		End If
	End Sub
	
	Private Sub ProcessFormatMoney(ByVal sender As Object, ByVal ev As EventArgs)
		Dim tb As TextBox
		Dim iThisControlNumber As Integer
		tb = CType(sender, TextBox)
		iThisControlNumber = GetControlNumber(tb.Name)
		Dim fd As FieldDefinition
		fd = CType(aFieldDefinitions.Item(iThisControlNumber), FieldDefinition)
		' Non-alphabetic text is parsed by Val and shown in the culture's currency format, e.g.
		' 12.5 appears as "$12.50" under en-US.
		tb.Text = Format(Val(StripAlpha(tb.Text)), "c")
		If tb.Text <> EnterTextboxValue Then
			Me.SetChangesMade(True)
		End If
	End Sub
	
	Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
		Dim fAbout As New frmAbout
		fAbout.ShowDialog()
	End Sub
	
	Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
		Me.Close()
	End Sub
	
	Private Sub mnuSetupReportDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetupReportDialog.Click
		Dim fSetupDialog As New frmSetupDialog
		fSetupDialog.oMainForm2 = Me
		fSetupDialog.ShowDialog()
	End Sub
	
	''' <summary>
	''' Escape leaves add or edit mode, first offering to save; outside those modes it offers to
	''' quit. F5 realigns and redisplays the page, and F10 saves while adding or editing.
	''' </summary>
	Private Sub frmMain2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Select Case e.KeyCode
			Case System.Windows.Forms.Keys.Escape
				e.Handled = True

				If mode = "edit" Or mode = "add" Then

					' Yes leaves edit mode only if SaveChanges reports success, otherwise the user
					' stays in edit mode; No discards edits by redrawing the page from the stored
					' record; Cancel keeps editing.
					If ChangesMade = True Then
						Select Case MsgBox("Save changes?", MsgBoxStyle.YesNoCancel, "Question")

							Case MsgBoxResult.Cancel
								Exit Sub

							Case MsgBoxResult.Yes
								If Me.SaveChanges(True) = True Then
									Me.SetChangesMade(False)
									' Mode is set before AdjustMenus and the status panel so both
									' reflect the new state, e.g. the panel reads "SELECT".
									mode = "select"
									Me.AdjustMenus()
									StatusBarPanel3.Text = UCase(mode)
									Me.EnableDisableFormControls()
								End If

							Case MsgBoxResult.No
								mode = "select"
								Me.AdjustMenus()
								StatusBarPanel3.Text = UCase(mode)
								Me.DrawPage()
								Me.EnableDisableFormControls()
						End Select
					Else

						' User has not made any changes - just exit edit mode without asking for confirmation
						mode = "select"
						Me.AdjustMenus()
						StatusBarPanel3.Text = UCase(mode)
						Me.DrawPage()
						Me.EnableDisableFormControls()
					End If

				Else
					' The End statement stops the whole process at once, without closing forms
					' normally.
					If MsgBox("Exit " & AppName & "?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
						End
					End If
				End If

			Case Keys.F5
				Me.AlignControls()
				Me.ShowCurrentPage()

			Case Keys.F10
				If mode = "add" Or mode = "edit" Then
					If SaveChanges(True) = True Then
						mode = "select"
						Me.AdjustMenus()
						StatusBarPanel3.Text = UCase(mode)
						Me.EnableDisableFormControls()
						Me.SetChangesMade(False)
					End If
					' F10 is marked handled only in add or edit mode, so in other modes the key
					' goes on to default processing.
					e.Handled = True
				End If
		End Select
	End Sub
	
	''' <summary>
	''' The report items differ only in the report number, 1 to 10, passed to Report along with the
	''' shared preview dialog.
	''' </summary>
	Private Sub mnuReports001_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports001.Click
		Report(PrintPreviewDialog1, 1, False)
	End Sub
	
	Private Sub mnuReports002_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports002.Click
		Report(PrintPreviewDialog1, 2, False)
	End Sub
	
	Private Sub mnuReports003_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports003.Click
		Report(PrintPreviewDialog1, 3, False)
	End Sub
	
	Private Sub mnuReports004_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports004.Click
		Report(PrintPreviewDialog1, 4, False)
	End Sub
	
	Private Sub mnuReports005_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports005.Click
		Report(PrintPreviewDialog1, 5, False)
	End Sub
	
	Private Sub mnuReports006_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports006.Click
		Report(PrintPreviewDialog1, 6, False)
	End Sub
	
	Private Sub mnuReports007_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports007.Click
		Report(PrintPreviewDialog1, 7, False)
	End Sub
	
	Private Sub mnuReports008_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports008.Click
		Report(PrintPreviewDialog1, 8, False)
	End Sub
	
	Private Sub mnuReports009_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports009.Click
		Report(PrintPreviewDialog1, 9, False)
	End Sub
	
	Private Sub mnuReports010_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports010.Click
		Report(PrintPreviewDialog1, 10, False)
	End Sub
	
	''' <summary>
	''' Sets the window caption, icon and navigation menu texts, then loads the list; it runs after
	''' a database has been opened.
	''' </summary>
	Public Sub InitialLoad()
		' the file chosen is valid and the database loaded was successful
		' now set form captions, load the grids, etc.
		If AppName <> "" Then
			Me.Text = AppName
		End If
		' With AppName "Inventory" and database "Parts", the caption becomes "Inventory (Parts)";
		' when AppName is empty, the name is added to whatever caption the form already has.
		If CurrentDatabaseName <> "" Then
			If Me.Text <> "" Then
				Me.Text = Me.Text & " "
			End If
			Me.Text = Me.Text & "(" & CurrentDatabaseName & ")"
		End If
		If Not AppIcon Is Nothing Then
			Me.Icon = AppIcon
		End If
		
		mnuFirstItem.Text = "&First " & LCase(ItemName) & ".."
		mnuPreviousItem.Text = "&Previous " & LCase(ItemName) & ".."
		mnuNextItem.Text = "&Next " & LCase(ItemName) & ".."
		mnuLastItem.Text = "&Last " & LCase(ItemName) & ".."
		
		LoadData()
		Me.SetChangesMade(False)
	End Sub
	
	''' <summary>
	''' Sets tooltips and window placement, then enters select mode; PageLoading stays 0 during
	''' setup and then becomes 1, which later lets LoadData call ShowCurrentPage.
	''' </summary>
	Private Sub frmMain2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
		PageLoading = 0
		
		' set toolbar1 tooltips
		ToolBar1.Buttons.Item(0).ToolTipText = "Add new " & LCase(ItemName)
		' Buttons 0 to 4 and 6 to 9 get item-specific tips; index 5 is left untouched.
		ToolBar1.Buttons.Item(1).ToolTipText = "Edit this " & LCase(ItemName)
		ToolBar1.Buttons.Item(2).ToolTipText = "Delete this " & LCase(ItemName)
		ToolBar1.Buttons.Item(3).ToolTipText = "Copy this " & LCase(ItemName)
		ToolBar1.Buttons.Item(4).ToolTipText = "Print this " & LCase(ItemName)
		ToolBar1.Buttons.Item(6).ToolTipText = "Goto first " & LCase(ItemName)
		ToolBar1.Buttons.Item(7).ToolTipText = "Goto previous " & LCase(ItemName)
		ToolBar1.Buttons.Item(8).ToolTipText = "Goto next " & LCase(ItemName)
		ToolBar1.Buttons.Item(9).ToolTipText = "Goto last " & LCase(ItemName)
		
		' GetSettingFromFile returns text that is converted implicitly under Option Strict Off;
		' the saved Top and Left are replaced straight away by the centring below.
		Me.Top = GetSettingFromFile(REGAPP, "Settings", "frmMain2.top", CStr(Me.Top))
		Me.Left = GetSettingFromFile(REGAPP, "Settings", "frmMain2.left", CStr(Me.Left))
		Me.Height = GetSettingFromFile(REGAPP, "Settings", "frmMain2.height", CStr(Me.Height))
		Me.Width = GetSettingFromFile(REGAPP, "Settings", "frmMain2.width", CStr(Me.Width))
		' The form is centred on the primary working area, e.g. height 600 in a 1000-pixel-high
		' area gives Top 200.
		Me.Top = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
		Me.Left = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
		' When no window state is saved, the default "maximized" applies.
		If GetSettingFromFile(REGAPP, "Settings", "frmMain2.windowstate", "maximized") = "maximized" Then
			Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		Else
			Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		End If
		
		StatusBarPanel1.Width = pnlListBox.Width
		PageLoading = 1
		
		Me.AlignControls()
		
		mode = "select"
		Me.AdjustMenus()
		StatusBarPanel3.Text = UCase(mode)
		Me.EnableDisableFormControls()
	End Sub
	
	''' <summary>
	''' Rewrites the ID index file next to the database, named by CollectionType plus "index.txt",
	''' with one ID per line taken from each record read from the data file.
	''' </summary>
	Public Sub BuildIndexFile()
		' look for an index.txt file. If it doesn't exist then execute a search
		' with no search criteria and build the file.
		
		Dim IndexFilePath As String = StripBackSlash(PathName(CurrentDatabasePath)) & "\" & CollectionType & "index.txt"
		If File.Exists(IndexFilePath) Then
			Try
				' If the old index cannot be deleted, the error is shown and no new file is
				' written.
				File.Delete(IndexFilePath)
			Catch ex As System.Exception
				modMain.ShowErrorMessage(ex)
				Exit Sub
			End Try
		End If
		
		' suck up this non-indexed data and write it out to a newly created file.
		Dim hFileOut As Integer
		hFileOut = FreeFile()
		FileOpen(hFileOut, IndexFilePath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
		Dim tFD As FieldDefinition
		Dim ctr1 As Integer
		Try
			' With no field definitions, the output file is closed while still empty and nothing
			' is written.
			tFD = aFieldDefinitions.Item(0) ' this value MUST be an ID field!
		Catch
			FileClose(hFileOut)
			Exit Sub
		End Try
		DataFileOpenRead()
		dr = New DataRecord
		Do While Not EOF(hDataIn)
			If FindDataname <> "" Then
				DataFileReadRecord(dr, FindDataname, FindDatavalue)
			Else
				DataFileReadRecord(dr, "", "")
			End If
			
			With dr
				For ctr1 = 0 To .Fields.Count - 1
					' Fields are "name=value" strings; with ID field "ID", the entry "id=42"
					' matches on its first three characters "id=", case-insensitively, and Mid
					' from position 4 writes "42".
					If LCase(Mid(CStr(.Fields.Item(ctr1)), 1, Len(tFD.Name) + 1)) = LCase(tFD.Name & "=") Then
						' we found the ID we're looking for
						PrintLine(hFileOut, Mid(CStr(.Fields.Item(ctr1)), Len(tFD.Name) + 2))
						Exit For
					End If
				Next ctr1
			End With
			
		Loop
		DataFileClose()
		FileClose(hFileOut)
	End Sub

	''' <summary>
	''' Fills lstItem with record IDs, selects the first item and draws it, either by scanning the
	''' data file for the active search or by reading the index file.
	''' </summary>
	Public Sub LoadData()
		' now load the list with the IDs perfoming an audit trail function here.
		' we could be doing a search and the indexed file could be missing or
		' we could be looking at all items so we need to take the info from the
		' master data file and push it into the listbox.

		Me.SetChangesMade(False)

		' clear listbox
		Me.lstItem.Items.Clear()

		' With no field definitions there is no ID field to read, so the list is left empty and
		' nothing is drawn.
		If aFieldDefinitions.Count = 0 Then Exit Sub

		If FindDataname <> "" Then
			' we're searching
			Dim tFD As FieldDefinition
			tFD = aFieldDefinitions.Item(0)
			DataFileOpenRead()
			dr = New DataRecord
			Do While Not EOF(hDataIn)
				' Inside the search branch this test always takes the filtered read; the ID
				' extraction matches BuildIndexFile's but adds to the listbox.
				If FindDataname <> "" Then
					DataFileReadRecord(dr, FindDataname, FindDatavalue)
				Else
					DataFileReadRecord(dr, "", "")
				End If

				With dr
					Dim ctr As Integer
					For ctr = 0 To .Fields.Count - 1
						If LCase(Mid(CStr(.Fields.Item(ctr)), 1, Len(tFD.Name) + 1)) = LCase(tFD.Name & "=") Then
							' we found the ID we're looking for
							Me.lstItem.Items.Add(Mid(CStr(.Fields.Item(ctr)), Len(tFD.Name) + 2))
							Exit For
						End If
					Next ctr
				End With

			Loop
			DataFileClose()
		Else
			' not searching so load the ID's from the indexed file
			' if it exists. Otherwise just suck up the master and
			' assume indexed file was deleted.

			Dim IndexFilePath As String
			IndexFilePath = StripBackSlash(PathName(CurrentDatabasePath)) & "\" & CollectionType & "index.txt"
			' A missing index is rebuilt first; if building fails, the second existence check
			' leaves the list empty instead of failing.
			If Not File.Exists(IndexFilePath) Then
				BuildIndexFile()
			End If
			If File.Exists(IndexFilePath) Then
				Dim hFD As Integer
				Dim strInput As String
				hFD = FreeFile()
				FileOpen(hFD, IndexFilePath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
				Do While Not EOF(hFD)
					strInput = LineInput(hFD)
					' Blank lines in the index file are skipped.
					If strInput <> "" Then
						lstItem.Items.Add(strInput)
					End If
				Loop
				FileClose(hFD)
			End If
		End If

		If lstItem.Items.Count > 0 Then
			lstItem.SetSelected(0, True)
		End If
		lstItem.Focus()
		Me.ShowItemCount()

		Me.SetChangesMade(False)

		Me.DrawPage()

		' if it's first run then the form is loading.
		' this will draw the 1st screen and load the tabs
		If PageLoading > 0 Then Me.ShowCurrentPage()
		Me.EnableDisableFormControls()
		If FindDataname <> "" Then
			' A search with no matches clears the search terms and calls LoadData again; with the
			' terms empty, the second call takes the index branch, so it recurses only once.
			If lstItem.Items.Count = 0 Then
				' no matches found. Display msg and reset listbox to show all values
				MsgBox("No " & PluralItemName & " matched your search.", MsgBoxStyle.OkOnly, "Info")
				FindDataname = ""
				FindDatavalue = ""
				LoadData()
			End If
		End If
	End Sub

	Private Sub ShowItemCount()
		' Shows the plural item name passed through Proper, a colon and the current list count.
		StatusBarPanel1.Text = Proper(PluralItemName) & ": " & CStr(lstItem.Items.Count)
	End Sub
	
	''' <summary>
	''' Shows the selected list item on the form by clearing it, reading that record by ID and
	''' putting its data on the page.
	''' </summary>
	Public Sub DrawPage()
		' this sub is called after every ADD,EDIT, and initial load. It puts data on the screen.
		Dim ctr1 As Integer
		
		' An empty list clears the form and deletes the temporary files "1tempimage.tmp" to
		' "26tempimage.tmp" in the images folder beside the database; a failed delete is reported
		' and the loop goes on.
		If lstItem.Items.Count = 0 Then
			ClearForm()
			' empty list - delete any image files
			For ctr1 = 1 To 26
				Dim strImageName As String = StripBackSlash(PathName(CurrentDatabasePath)) & "\images\" & CStr(ctr1) & "tempimage.tmp"
				If File.Exists(strImageName) Then
					Try
						File.Delete(strImageName)
					Catch ex As Exception
						ShowErrorMessage(ex)
					End Try
				End If
			Next ctr1
		End If
		
		' With nothing selected, including the empty-list case above, the form is left cleared.
		If lstItem.SelectedItems.Count < 1 Then
			' no items in listbox - return.
			Exit Sub
		End If
		ClearForm()
		ReadData(CStr(lstItem.Items.Item(lstItem.SelectedIndex)))
		PutDataOnPage()
	End Sub


End Class

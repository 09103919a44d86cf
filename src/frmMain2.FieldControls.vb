' Builds, refreshes and reveals the per-field input controls of the work panel from the field
' definitions list aFieldDefinitions. BuildControls creates a label for each definition index i.
' It also creates controls chosen by the field's type, names them with a type prefix plus i (such
' as "txt3" or "cbo3"), hides most of them and wires their event handlers. ShowCurrentPage and
' RepopulateCombo later find these controls through GetControlByTypeAndNumber with the same prefix
' and index, so BuildControls must run first and the prefixes must stay in step across the three
' methods. Single-choice lookup fields get a combo box whose items come from a per-field text file
' beside the current database, seeded from a ".default" file beside the executable when missing.
' Every file open and close bumps the shared counters fo and fc.
Option Strict Off
Option Explicit On 

Partial Public Class frmMain2
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Reloads the drop-down list of one single-choice lookup field, matched by name without regard
	''' to case, from its text file; a name that matches no such field leaves every combo untouched.
	''' </summary>
	Public Sub RepopulateCombo(ByVal asDataName As String, ByVal abRedrawPage As Boolean)
		Dim i As Integer
		Dim fld As FieldDefinition
		Dim cbo As System.Windows.Forms.ComboBox
		Dim sTextFilePath As String
		Dim sDefaultFilePath As String
		Dim iFN As Integer
		Dim sLine As String
		Dim e As Exception
		
		For i = 0 To aFieldDefinitions.Count - 1
			fld = aFieldDefinitions.Item(i)
			' Only lookup fields without multiple selection own a "cbo" control, so other fields
			' are skipped even when their name matches.
			If fld.Lookup And (fld.AllowMultiple = False) Then
				If LCase(fld.Name) = LCase(asDataName) Then
					' Refresh list.
					cbo = GetControlByTypeAndNumber("cbo", i)
					cbo.Items.Clear()
					' "(none)" goes in first so the list still offers an empty choice when the
					' file has no lines or reading stops early.
					cbo.Items.Add("(none)")
					' Grab the items from the file.
					sTextFilePath = StripBackSlash(PathName(CurrentDatabasePath)) & "\" & fld.Name & ".txt"
					sDefaultFilePath = StripBackSlash(PathName(System.Windows.Forms.Application.ExecutablePath)) & "\" & fld.Name & ".default"
					If Not System.IO.File.Exists(sTextFilePath) Then
						' No file has been created for this...create it using
						' the default file to populate.
						If System.IO.File.Exists(sDefaultFilePath) Then
							'copy from the default path to the current database file.
							Try
								System.IO.File.Copy(sDefaultFilePath, sTextFilePath)
							Catch e
								ShowErrorMessage(e)
								' On a failed copy the combo keeps only "(none)" and no file is
								' read, whereas BuildControls falls back to reading the default
								' file.
								Exit Sub
							End Try
						Else
							' Must create a blank file.
							iFN = FreeFile
							' Opening for output creates an empty file so later calls find it; the
							' sub then returns with the list holding only "(none)", since an empty
							' file has nothing to add.
							FileOpen(iFN, sTextFilePath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
							' fo and fc count file opens and closes; each FileOpen in this file is
							' followed by its FileClose, and both counters move together.
							fo = fo + 1
							FileClose(iFN)
							fc = fc + 1
							Exit Sub
						End If
					End If
					' Open the file and suck in the lines.
					iFN = FreeFile
					FileOpen(iFN, sTextFilePath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
					fo = fo + 1
					' Blank lines are dropped, so a file holding "Red", "" and "Blue" adds two
					' items after "(none)".
					Do While Not EOF(iFN)
						sLine = LineInput(iFN)
						If sLine <> "" Then
							cbo.Items.Add(sLine)
						End If
					Loop 
					FileClose(iFN)
					fc = fc + 1
					' Only the first matching field is refreshed; any later field with the same
					' name is not reached.
					Exit For
				End If
			End If
		Next i
		
	End Sub
	
	''' <summary>
	''' Creates every field's controls once, in definition order, and adds them to pnlWork; no
	''' positions are set here, and most controls start hidden until ShowCurrentPage reveals them.
	''' </summary>
	Public Sub BuildControls()
		
		Dim i As Integer
		Dim fld As FieldDefinition
		Dim iColumnWidth As Integer
		Dim iMaxColumnWidthInChars As Integer
		Dim lblDisp As System.Windows.Forms.Label
		Dim chkField As System.Windows.Forms.CheckBox
		Dim txtMoney As System.Windows.Forms.TextBox
		Dim txtImage As System.Windows.Forms.TextBox
		Dim imgField As System.Windows.Forms.PictureBox
		Dim btnLookupImage As System.Windows.Forms.PictureBox
		Dim btnZoomImage As System.Windows.Forms.PictureBox
		Dim btnResetImage As System.Windows.Forms.PictureBox
		Dim txtNote As System.Windows.Forms.TextBox
		Dim btnLookupNote As System.Windows.Forms.PictureBox
		Dim txtInteger As System.Windows.Forms.TextBox
		Dim txtDate As System.Windows.Forms.TextBox
		Dim btnLookupDate As System.Windows.Forms.PictureBox
		Dim sTextFilePath As String
		Dim sDefaultFilePath As String
		Dim iFN As Integer
		Dim sLine As String
		Dim cboField As System.Windows.Forms.ComboBox
		Dim btnAddItem As System.Windows.Forms.PictureBox
		Dim e As Exception
		Dim txtGeneral As System.Windows.Forms.TextBox
		Dim btnLookupField As System.Windows.Forms.PictureBox
		Dim sFieldType As String
		
		' Widths are 10 pixels per character of field length, capped at 15 characters (150 pixels)
		' unless auto-sizing applies; a field of length 8 gets 80 pixels and one of length 40 gets
		' 150.
		iColumnWidth = 10
		iMaxColumnWidthInChars = 15
		
		For i = 0 To aFieldDefinitions.Count - 1
			fld = CType(aFieldDefinitions.Item(i), FieldDefinition)
			' Puts the field name onto the panel: (Do once, then set field type.)
			lblDisp = New System.Windows.Forms.Label
			' The "lbl" prefix plus index is how ShowCurrentPage finds this label again.
			lblDisp.Name = "lbl" & CStr(i)
			lblDisp.Text = ReplaceUnderscoresWithSpaces(fld.DisplayName)
			lblDisp.AutoSize = True
			lblDisp.Visible = False
			lblDisp.SendToBack()
			If fld.Required Then
				lblDisp.ForeColor = System.Drawing.Color.Red
			End If
			' Only boolean fields react to clicks on their label, through ProcessLabelClick.
			If fld.Type = "boolean" Then
				AddHandler lblDisp.Click, AddressOf ProcessLabelClick
			End If
			pnlWork.Controls.Add(lblDisp)
			sFieldType = fld.Type
			Select Case sFieldType
				Case "boolean"
					chkField = New System.Windows.Forms.CheckBox()
					chkField.Name = "chk" & CStr(i)
					' TabIndex follows the field index, so tabbing moves through fields in
					' definition order.
					chkField.TabIndex = i
					chkField.Visible = False
					chkField.BringToFront()
					AddHandler chkField.CheckedChanged, AddressOf ProcessCheckboxChanged
					AddHandler chkField.Enter, AddressOf ProcessEnterCheckbox
					pnlWork.Controls.Add(chkField)
				Case "money"
					txtMoney = New System.Windows.Forms.TextBox
					txtMoney.Name = "txt" & CStr(i)
					txtMoney.Text = ""
					txtMoney.MaxLength = fld.Len
					' With AutoSizeFields on, money width has no cap: a length of 40 gives 400
					' pixels instead of 150.
					If AutoSizeFields Then
						txtMoney.Width = fld.Len * iColumnWidth
					Else
						' IIf returns Object, and assigning it to Width compiles only because
						' Option Strict is Off.
						txtMoney.Width = IIf(fld.Len > iMaxColumnWidthInChars, iMaxColumnWidthInChars * iColumnWidth, fld.Len * iColumnWidth)
					End If
					txtMoney.TabIndex = i
					txtMoney.BringToFront()
					txtMoney.Visible = False
					' Leaving the box runs ProcessFormatMoney, so formatting happens on exit
					' rather than on each keystroke.
					AddHandler txtMoney.Leave, AddressOf ProcessFormatMoney
					AddHandler txtMoney.KeyDown, AddressOf ProcessKeyDown
					AddHandler txtMoney.Enter, AddressOf ProcessEnterTextbox
					pnlWork.Controls.Add(txtMoney)
				Case "image"
					imgField = New System.Windows.Forms.PictureBox
					imgField.Name = "pic" & CStr(i)
					imgField.Width = 100
					imgField.Height = 100
					' Unlike the other controls, the picture box is visible from the start,
					' showing the no-picture icon from imgList100by100.
					imgField.Visible = True
					imgField.Image = imgList100by100.Images(0) 'no-picture icon
					' Double-clicking the picture runs the same handler as the attach button
					' below.
					AddHandler imgField.DoubleClick, AddressOf ProcessLookupImageButton
					pnlWork.Controls.Add(imgField)
					' The hidden "txt" box shares the picture's index; ShowCurrentPage reads its
					' Text to decide whether to reset the picture to the no-picture icon.
					txtImage = New System.Windows.Forms.TextBox
					txtImage.Name = "txt" & CStr(i)
					txtImage.Visible = False
					pnlWork.Controls.Add(txtImage)
					btnLookupImage = New System.Windows.Forms.PictureBox
					btnLookupImage.Name = "btnAddPic" & CStr(i)
					btnLookupImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
					btnLookupImage.Image = Me.ImageList1.Images(2) 'attach.ico
					btnLookupImage.Visible = False
					AddHandler btnLookupImage.Click, AddressOf ProcessLookupImageButton
					pnlWork.Controls.Add(btnLookupImage)
					btnZoomImage = New System.Windows.Forms.PictureBox
					btnZoomImage.Name = "btnZoom" & CStr(i)
					btnZoomImage.Text = "Zoom"
					btnZoomImage.Image = Me.ImageList1.Images(0) '"Lookup"
					btnZoomImage.Visible = False
					btnZoomImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
					AddHandler btnZoomImage.Click, AddressOf ProcessZoomImageButton
					pnlWork.Controls.Add(btnZoomImage)
					btnResetImage = New System.Windows.Forms.PictureBox
					btnResetImage.Name = "btnReset" & CStr(i)
					btnResetImage.Text = "Reset"
					btnResetImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
					btnResetImage.Image = Me.ImageList1.Images(3) 'refresh.ico
					btnResetImage.Visible = False
					AddHandler btnResetImage.Click, AddressOf ProcessResetImageButton
					pnlWork.Controls.Add(btnResetImage)
				Case "text"
					txtNote = New System.Windows.Forms.TextBox
					txtNote.Name = "txt" & CStr(i)
					txtNote.Text = ""
					' Notes ignore fld.Len and are fixed at 2048 characters, 150 pixels wide and
					' 70 high.
					txtNote.MaxLength = 2048
					txtNote.Width = iMaxColumnWidthInChars * iColumnWidth
					txtNote.Height = 70
					txtNote.Multiline = True
					txtNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
					txtNote.TabIndex = i
					txtNote.BringToFront()
					txtNote.Visible = False
					AddHandler txtNote.Leave, AddressOf ProcessChangesMade
					AddHandler txtNote.KeyDown, AddressOf ProcessKeyDown
					AddHandler txtNote.Enter, AddressOf ProcessEnterTextbox
					pnlWork.Controls.Add(txtNote)
					btnLookupNote = New System.Windows.Forms.PictureBox
					btnLookupNote.Name = "btnExpand" & CStr(i)
					' Left is read before the note box has been positioned in this method, so the
					' button lands one pixel past the box's current right edge, for example at 151
					' when the box is still at 0.
					btnLookupNote.Left = txtNote.Left + txtNote.Width + 1
					btnLookupNote.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
					btnLookupNote.Image = Me.ImageList1.Images(0) '"Lookup"
					btnLookupNote.TabIndex = i
					btnLookupNote.Visible = False
					AddHandler btnLookupNote.Click, AddressOf ProcessBigTextboxExpand
					pnlWork.Controls.Add(btnLookupNote)
				Case "int"
					txtInteger = New System.Windows.Forms.TextBox
					txtInteger.Name = "txt" & CStr(i)
					txtInteger.Text = ""
					txtInteger.MaxLength = fld.Len
					' Integer boxes are always capped at 150 pixels, even with AutoSizeFields on.
					txtInteger.Width = IIf(fld.Len > iMaxColumnWidthInChars, iMaxColumnWidthInChars * iColumnWidth, fld.Len * iColumnWidth)
					txtInteger.TabIndex = i
					txtInteger.BringToFront()
					txtInteger.Visible = False
					AddHandler txtInteger.Enter, AddressOf ProcessEnterTextbox
					AddHandler txtInteger.Leave, AddressOf ProcessFormatInteger
					AddHandler txtInteger.KeyDown, AddressOf ProcessKeyDown
					pnlWork.Controls.Add(txtInteger)
				Case "date"
					txtDate = New System.Windows.Forms.TextBox
					txtDate.Name = "txt" & CStr(i)
					txtDate.Text = ""
					txtDate.MaxLength = fld.Len
					If AutoSizeFields Then
						txtDate.Width = fld.Len * iColumnWidth
					Else
						txtDate.Width = IIf(fld.Len > iMaxColumnWidthInChars, iMaxColumnWidthInChars * iColumnWidth, fld.Len * iColumnWidth)
					End If
					txtDate.TabIndex = i
					txtDate.BringToFront()
					txtDate.Visible = False
					AddHandler txtDate.Enter, AddressOf ProcessEnterTextbox
					' Dates use their own leave and key-down handlers, ProcessDateTextbox and
					' ProcessDateKeyDown, in place of the shared ones.
					AddHandler txtDate.Leave, AddressOf ProcessDateTextbox
					AddHandler txtDate.KeyDown, AddressOf ProcessDateKeyDown
					pnlWork.Controls.Add(txtDate)
					btnLookupDate = New System.Windows.Forms.PictureBox
					btnLookupDate.Name = "btnLookupDate" & CStr(i)
					btnLookupDate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
					btnLookupDate.Image = Me.ImageList1.Images(1)
					btnLookupDate.TabIndex = i
					btnLookupDate.Visible = False
					AddHandler btnLookupDate.Click, AddressOf ProcessLookupDateButton
					pnlWork.Controls.Add(btnLookupDate)
				Case Else
					' Any type not named above falls here: single-choice lookups get a combo with
					' an add-item button, and all others get a text box.
					If fld.Lookup And (fld.AllowMultiple = False) Then
						cboField = New System.Windows.Forms.ComboBox
						cboField.Name = "cbo" & CStr(i)
						cboField.Width = IIf(fld.Len > iMaxColumnWidthInChars, iMaxColumnWidthInChars * iColumnWidth, fld.Len * iColumnWidth)
						' The IIf above already limits the width to 150 pixels, so this check
						' keeps the same limit.
						If cboField.Width > iMaxColumnWidthInChars * iColumnWidth Then cboField.Width = iMaxColumnWidthInChars * iColumnWidth
						
						' DropDownList limits input to listed items, and with Sorted on the combo
						' orders the items itself rather than keeping file order.
						cboField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
						cboField.TabIndex = i
						cboField.Sorted = True
						cboField.BringToFront()
						cboField.Visible = False
						
						' Grab the items from the file.
						sTextFilePath = StripBackSlash(PathName(CurrentDatabasePath)) & "\" & fld.Name & ".txt"
						sDefaultFilePath = StripBackSlash(PathName(System.Windows.Forms.Application.ExecutablePath)) & "\" & fld.Name & ".default"
						' Seeding follows the same rule as in RepopulateCombo, but failures don't
						' abort here, and a newly created blank file is still opened and read,
						' leaving just "(none)".
						If Not System.IO.File.Exists(sTextFilePath) Then
							' No file has been created for this...create it using
							' the default file to populate.
							If System.IO.File.Exists(sDefaultFilePath) Then
								'copy from the default path to the current database file.
								Try
									System.IO.File.Copy(sDefaultFilePath, sTextFilePath)
								Catch e
									ShowErrorMessage(e)
									' The list is then read from the default file itself.
									sTextFilePath = sDefaultFilePath
								End Try
							Else
								' Must create a blank file.
								iFN = FreeFile
								FileOpen(iFN, sTextFilePath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
								fo = fo + 1
								FileClose(iFN)
								fc = fc + 1
							End If
						End If
						' Open the file and suck in the lines.
						iFN = FreeFile
						FileOpen(iFN, sTextFilePath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
						fo = fo + 1
						cboField.Items.Add("(none)")
						Do While Not EOF(iFN)
							sLine = LineInput(iFN)
							If sLine <> "" Then
								cboField.Items.Add(sLine)
							End If
						Loop 
						FileClose(iFN)
						fc = fc + 1
						AddHandler cboField.Leave, AddressOf ProcessComboChangesMade
						AddHandler cboField.Enter, AddressOf ProcessEnterCombo
						AddHandler cboField.KeyDown, AddressOf ProcessKeyDown
						pnlWork.Controls.Add(cboField)
						' The add-item button shares index i with the combo, and ShowCurrentPage
						' shows the two together.
						btnAddItem = New System.Windows.Forms.PictureBox
						btnAddItem.Name = "btnAddItem" & CStr(i)
						btnAddItem.Visible = False
						btnAddItem.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
						btnAddItem.Image = Me.ImageList1.Images(2) '"AddItem"
						AddHandler btnAddItem.Click, AddressOf ProcessAddItemButton
						pnlWork.Controls.Add(btnAddItem)
					Else
						' General text box.
						txtGeneral = New System.Windows.Forms.TextBox
						txtGeneral.Name = "txt" & CStr(i)
						txtGeneral.Text = ""
						txtGeneral.MaxLength = fld.Len
						If AutoSizeFields Then
							txtGeneral.Width = fld.Len * iColumnWidth
							' Auto-sized general boxes are still capped at 450 pixels: a length of
							' 60 gives 600, which is trimmed to 450.
							If txtGeneral.Width > 450 Then txtGeneral.Width = 450
						Else
							txtGeneral.Width = IIf(fld.Len > iMaxColumnWidthInChars, iMaxColumnWidthInChars * iColumnWidth, fld.Len * iColumnWidth)
						End If
						txtGeneral.TabIndex = i
						txtGeneral.BringToFront()
						txtGeneral.Visible = False
						' In this branch Lookup implies AllowMultiple, since single-choice lookups
						' took the combo branch; such boxes are read-only, grey and hold up to
						' 32000 characters, so their value cannot be typed in.
						If fld.Lookup Then
							txtGeneral.ReadOnly = True
							txtGeneral.BackColor = System.Drawing.Color.Gainsboro
							txtGeneral.TabStop = True
							txtGeneral.MaxLength = 32000
						End If
						AddHandler txtGeneral.Leave, AddressOf ProcessGeneralTextbox
						AddHandler txtGeneral.Enter, AddressOf ProcessEnterTextbox
						AddHandler txtGeneral.KeyDown, AddressOf ProcessKeyDown
						pnlWork.Controls.Add(txtGeneral)
						' Given the enclosing branch, this test is true exactly when fld.Lookup
						' is.
						If fld.Lookup And fld.AllowMultiple Then
							btnLookupField = New System.Windows.Forms.PictureBox
							btnLookupField.Name = "btnLookup" & CStr(i)
							btnLookupField.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
							btnLookupField.Image = Me.ImageList1.Images(0) '"Lookup"
							btnLookupField.TabIndex = i
							btnLookupField.Visible = False
							AddHandler btnLookupField.Click, AddressOf ProcessLookupButton
							pnlWork.Controls.Add(btnLookupField)
						End If
					End If
			End Select
		Next i
	End Sub
	
	''' <summary>
	''' Reveals each field's label and controls by looking them up under the prefixes BuildControls
	''' used; BuildControls must already have run over the same aFieldDefinitions.
	''' </summary>
	Public Sub ShowCurrentPage()
		Dim i As Integer
		Dim fld As FieldDefinition
		' Start showing items:
		For i = 0 To aFieldDefinitions.Count - 1
			fld = CType(aFieldDefinitions.Item(i), FieldDefinition)
			Dim lblDisp As System.Windows.Forms.Label = CType(GetControlByTypeAndNumber("lbl", i), System.Windows.Forms.Label)
			lblDisp.Visible = True
			
			Select Case fld.Type
				Case "boolean"
					Dim chkField As System.Windows.Forms.CheckBox = CType(GetControlByTypeAndNumber("chk", i), System.Windows.Forms.CheckBox)
					chkField.Visible = True
				Case "money"
					Dim txtMoney As System.Windows.Forms.TextBox = CType(GetControlByTypeAndNumber("txt", i), System.Windows.Forms.TextBox)
					txtMoney.Visible = True
				' Only the picture is revealed for images; the attach, zoom and reset buttons
				' created with it are not made visible here.
				Case "image"
					Dim txtImage As System.Windows.Forms.TextBox = CType(GetControlByTypeAndNumber("txt", i), System.Windows.Forms.TextBox)
					Dim imgField As System.Windows.Forms.PictureBox = CType(GetControlByTypeAndNumber("pic", i), System.Windows.Forms.PictureBox)
					' An empty hidden text box means no image is set, so the picture is restored
					' to 100 by 100 pixels with the no-picture icon, replacing any size or image
					' left from before.
					If txtImage.Text <> "" Then
						imgField.Visible = True
					Else
						imgField.Width = 100
						imgField.Height = 100
						imgField.Image = imgList100by100.Images(0) 'no-picture icon
						imgField.Visible = True
					End If
				Case "text"
					Dim txtNote As System.Windows.Forms.TextBox = CType(GetControlByTypeAndNumber("txt", i), System.Windows.Forms.TextBox)
					txtNote.Visible = True
					Dim btnLookupNote As System.Windows.Forms.PictureBox = CType(GetControlByTypeAndNumber("btnExpand", i), System.Windows.Forms.PictureBox)
					btnLookupNote.Visible = True
				Case "int"
					Dim txtInteger As System.Windows.Forms.TextBox = CType(GetControlByTypeAndNumber("txt", i), System.Windows.Forms.TextBox)
					txtInteger.Visible = True
				Case "date"
					Dim txtDate As System.Windows.Forms.TextBox = CType(GetControlByTypeAndNumber("txt", i), System.Windows.Forms.TextBox)
					txtDate.Visible = True
					Dim btnLookupDate As System.Windows.Forms.PictureBox = CType(GetControlByTypeAndNumber("btnLookupDate", i), System.Windows.Forms.PictureBox)
					btnLookupDate.Visible = True
				Case Else
					' This test must match the branch BuildControls took, since only those names
					' exist for the field; a lookup field with AllowMultiple has "txt" and
					' "btnLookup" controls, not "cbo".
					If fld.Lookup And (fld.AllowMultiple = False) Then
						Dim cboField As System.Windows.Forms.ComboBox = CType(GetControlByTypeAndNumber("cbo", i), System.Windows.Forms.ComboBox)
						cboField.Visible = True
						Dim btnAddItem As System.Windows.Forms.PictureBox = CType(GetControlByTypeAndNumber("btnAddItem", i), System.Windows.Forms.PictureBox)
						btnAddItem.Visible = True
					Else
						Dim txtGeneral As System.Windows.Forms.TextBox = CType(GetControlByTypeAndNumber("txt", i), System.Windows.Forms.TextBox)
						txtGeneral.Visible = True
						If fld.Lookup And fld.AllowMultiple Then
							Dim btnLookupField As System.Windows.Forms.PictureBox = CType(GetControlByTypeAndNumber("btnLookup", i), System.Windows.Forms.PictureBox)
							btnLookupField.Visible = True
						End If
					End If
			End Select
		Next i
		
	End Sub
	
End Class

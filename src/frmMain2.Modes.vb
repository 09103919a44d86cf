' Keeps the main form's toolbar, menus, status bar and work-panel controls in step with the
' current mode string ("select", "add" or "edit"). EnableDisableFormControls first refreshes the
' toolbar through EnableDisableToolbarButtons. It then walks every control on pnlWork and decides
' visibility, enabling, font weight and label colour from the control name's prefix. For labels
' and pictures it also uses the field number encoded in the name. SetStatusMessage builds a
' per-field hint from the field's definition. None of these routines changes mode, so callers must
' set it before calling them.
Option Explicit On 

Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

#Region " General Subroutines "

    ''' <summary>
    ''' Clears the hint in select mode; otherwise shows the field's status message, or its display
    ''' name when that is empty, followed by at most one key hint. The checks run in order (date,
    ''' then text, then AllowMultiple, then Lookup), so only the first match adds a hint. For
    ''' example, a non-multiple Lookup field named "Author" with no status message shows "Author
    ''' (press Ins to add a new Author)".
    ''' </summary>
    Private Sub SetStatusMessage(ByVal FieldNumber As Integer)
        'FieldNumber    Field number
        '

        'If we are in selecting mode than blank out the status message
        If mode = "select" Then
            StatusBarPanel2.Text = ""
        Else
            With CType(Collect.aFieldDefinitions(FieldNumber), FieldDefinition)
                'If there is a status message then get it otherwise just use name of field
                If Not .StatusMessage = "" Then
                    ' The trailing space separates the text from the key hint appended below.
                    StatusBarPanel2.Text = Trim(.StatusMessage) + " "
                Else
                    StatusBarPanel2.Text = Trim(.DisplayName) + " "
                End If

                If .Type = "date" Then
                    StatusBarPanel2.Text = StatusBarPanel2.Text + "(press F3 for calendar)"
                ElseIf .Type = "text" Then
                    StatusBarPanel2.Text = StatusBarPanel2.Text + "(press F3 for expanded notes)"
                ElseIf .AllowMultiple Then
                    StatusBarPanel2.Text = StatusBarPanel2.Text + "(press F3 to select " + .PluralName + ")"
                ElseIf .Lookup Then
                    StatusBarPanel2.Text = StatusBarPanel2.Text + "(press Ins to add a new " + .DisplayName + ")"
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Keeps the left status panel as wide as the list panel after the user drags the splitter.
    ''' </summary>
    Private Sub Splitter1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        StatusBarPanel1.Width = Me.pnlListBox.Width
    End Sub

    Public Sub EnableDisableFormControls()
        Dim ctl As Control
        Dim fntNew As Font
        Dim bEnable As Boolean
        Dim fd As FieldDefinition
        Dim FieldNumber As Integer
        Dim picImage As PictureBox
        Dim txtField As TextBox

        ' bEnable ends up True in add or edit mode and False in select mode; the loop below uses
        ' it for visibility, bolding, label colour and enabling.
        bEnable = True

        ' The toolbar depends only on mode and list state, so it is updated before the control
        ' loop.
        EnableDisableToolbarButtons()

        If mode = "select" Then
            mnuOpenDb.Enabled = True
            bEnable = False
            Me.lstItem.Enabled = True
            Me.StatusBarPanel2.Text = ""
        Else
            mnuOpenDb.Enabled = False

            Me.lstItem.Enabled = False

        End If

        ' The lookup, zoom and reset buttons are matched before the generic prefix checks because
        ' they also start with "btn". They are only shown or hidden and never restyled or enabled.
        For Each ctl In pnlWork.Controls

            'Disable the lookup button if not in edit or add mode
            If LCase(Mid(ctl.Name, 1, 9)) = "btnlookup" Then
                ctl.Visible = bEnable
                'Disable the zoom button if not in edit or add mode
            ElseIf LCase(Mid(ctl.Name, 1, 7)) = "btnzoom" Then
                ctl.Visible = bEnable
                'Disable the reset button if not in edit or add mode
            ElseIf LCase(Mid(ctl.Name, 1, 8)) = "btnreset" Then
                ctl.Visible = bEnable
            Else
                'Select all labels, buttons that contain text and bold them
                If BoldOnEdit Then
                    ' When BoldOnEdit is set, every control except labels and buttons gets a new
                    ' bold font while editing and a regular one in select mode.
                    Select Case LCase(Mid(ctl.Name, 1, 3))
                        Case "lbl", "btn"
                        Case Else
                            'Get new font to use by applying opposite of the bEnable flag to the current font style
                            'This will cause your font style to be a bit misleading.
                            If bEnable = True Then
                                fntNew = New Font(ctl.Font, FontStyle.Bold)
                            Else
                                fntNew = New Font(ctl.Font, FontStyle.Regular)
                            End If

                            ctl.Font = fntNew
                    End Select

                End If

                Select Case LCase(Mid(ctl.Name, 1, 3))
                    Case "lbl"
                        If bEnable = True Then
                            'get the control number
                            FieldNumber = GetControlNumber(ctl.Name)
                            ' The label's number indexes aFieldDefinitions. Required fields get
                            ' red labels only while editing, and in select mode every label is
                            ' reset to black.
                            fd = CType(aFieldDefinitions(FieldNumber), FieldDefinition)

                            'if field is required, make label color red, else leave it black
                            If fd.Required = True Then
                                ctl.ForeColor = Color.Red
                            Else
                                ctl.ForeColor = Color.Black
                            End If
                        Else
                            ctl.ForeColor = Color.Black
                        End If
                    Case "pic"
                        ' The picture's number locates its paired txt control. Only pictures whose
                        ' text is empty are touched: in select mode they are cleared, and in add
                        ' or edit mode they show the first image of imgList100by100 at 100 by 100.
                        FieldNumber = GetControlNumber(ctl.Name)
                        txtField = CType(GetControlByTypeAndNumber("txt", FieldNumber), TextBox)
                        picImage = CType(GetControlByTypeAndNumber("pic", FieldNumber), PictureBox)

                        If mode = "select" Then
                            If txtField.Text = "" Then
                                picImage.Width = 100
                                picImage.Height = 100
                                picImage.Image = Nothing
                            End If

                        Else
                            If txtField.Text = "" Then
                                picImage.Width = 100
                                picImage.Height = 100
                                picImage.Image = Me.imgList100by100.Images(0)
                            End If

                        End If

                    Case "btn"
                        'Show or hide depending upon mode
                        If mode = "select" Then
                            ctl.Visible = False
                        Else
                            'don't hide btn's on cp options screen or intro screen
                            ctl.Visible = True
                        End If

                        ' When DisableFieldsInSelectMode is off, buttons stay enabled in every
                        ' mode, and in select mode keyboard focus is returned to the item list.
                        If DisableFieldsInSelectMode Then
                            'Disable the control
                            ctl.Enabled = bEnable
                        Else
                            'Enable btn
                            ctl.Enabled = True

                            If mode = "select" Then
                                Me.lstItem.Focus()
                            End If
                        End If
                    Case Else
                        ' Other field controls follow the same rule as buttons: they are disabled
                        ' in select mode only when DisableFieldsInSelectMode is set.
                        If DisableFieldsInSelectMode Then
                            'Disable the control
                            ctl.Enabled = bEnable
                        Else
                            'Enable btn
                            ctl.Enabled = True

                            If mode = "select" Then
                                Me.lstItem.Focus()
                            End If
                        End If
                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' Buttons 11 and 12 are on only in add or edit mode, button 0 only in select mode, 1 to 4 need
    ''' a selected item, and 6 to 9 need at least one list item. A mode string other than these
    ''' three leaves every button unchanged.
    ''' </summary>
    Private Sub EnableDisableToolbarButtons()

        Select Case mode
            Case "select"
                ToolBar1.Buttons(11).Enabled = False
                ToolBar1.Buttons(12).Enabled = False

                ToolBar1.Buttons(0).Enabled = True
                ToolBar1.Buttons(1).Enabled = False
                ToolBar1.Buttons(2).Enabled = False
                ToolBar1.Buttons(3).Enabled = False
                ToolBar1.Buttons(4).Enabled = False

                ' SelectedIndex is -1 when nothing is selected, which keeps 1 to 4 disabled.
                If Me.lstItem.SelectedIndex <> -1 Then
                    ToolBar1.Buttons(1).Enabled = True
                    ToolBar1.Buttons(2).Enabled = True
                    ToolBar1.Buttons(3).Enabled = True
                    ToolBar1.Buttons(4).Enabled = True
                End If

                ToolBar1.Buttons(6).Enabled = False
                ToolBar1.Buttons(7).Enabled = False
                ToolBar1.Buttons(8).Enabled = False
                ToolBar1.Buttons(9).Enabled = False

                If Me.lstItem.Items.Count > 0 Then
                    ToolBar1.Buttons(6).Enabled = True

                    ' Button 7 needs an item before the current one and button 8 needs one after
                    ' it. For example, with 3 items and index 2 selected, 7 is on (2 > 0) and 8 is
                    ' off (3 < 3 fails). With nothing selected (-1), 7 is off and 8 is on (0 < 3).
                    If Me.lstItem.SelectedIndex > 0 Then
                        ToolBar1.Buttons(7).Enabled = True
                    End If

                    If Me.lstItem.SelectedIndex + 1 < Me.lstItem.Items.Count Then
                        ToolBar1.Buttons(8).Enabled = True
                    End If

                    ToolBar1.Buttons(9).Enabled = True
                End If

            Case "add"
                ToolBar1.Buttons(11).Enabled = True
                ToolBar1.Buttons(12).Enabled = True

                ToolBar1.Buttons(0).Enabled = False
                ToolBar1.Buttons(1).Enabled = False
                ToolBar1.Buttons(2).Enabled = False
                ToolBar1.Buttons(3).Enabled = False
                ToolBar1.Buttons(4).Enabled = False

                ToolBar1.Buttons(6).Enabled = False
                ToolBar1.Buttons(7).Enabled = False
                ToolBar1.Buttons(8).Enabled = False
                ToolBar1.Buttons(9).Enabled = False

            Case "edit"
                ToolBar1.Buttons(11).Enabled = True
                ToolBar1.Buttons(12).Enabled = True
                ToolBar1.Buttons(0).Enabled = False
                ToolBar1.Buttons(1).Enabled = False
                ToolBar1.Buttons(2).Enabled = False
                ToolBar1.Buttons(3).Enabled = False
                ToolBar1.Buttons(4).Enabled = False

                ToolBar1.Buttons(6).Enabled = False
                ToolBar1.Buttons(7).Enabled = False
                ToolBar1.Buttons(8).Enabled = False
                ToolBar1.Buttons(9).Enabled = False

        End Select

    End Sub

    Private Sub lstItem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstItem.DoubleClick
        ' Double-clicking a list entry starts editing that item.
        EditItem()
    End Sub

    Private Sub mnuUpgrade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpgrade.Click
        'Open upgrade page for program
        ShellOpen("http://www.vendor.example/upgrade/" + CollectionType + ".html")

    End Sub

#Region " Menu AdjustMenus "
    ''' <summary>
    ''' Find, Reports and Tools are disabled while a record is being added or edited; any other mode
    ''' value enables them.
    ''' </summary>
    Private Sub AdjustMenus()
        Select Case Me.mode
            Case "add", "edit"
                mnuFind.Enabled = False
                mnuReports.Enabled = False
                mnuTools.Enabled = False

            Case Else
                mnuFind.Enabled = True
                mnuReports.Enabled = True
                mnuTools.Enabled = True

        End Select

    End Sub
#End Region


#End Region

End Class

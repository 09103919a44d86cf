' Lets the user pick one line from a lookup list file named DataName.txt in the current database
' folder. If the file is missing, an empty one is created and the list is left empty. A pick by
' button or double-click writes the item into ReturnToControl, when set, and into the shared
' SelectedValue. CancelSelectLookup is set True on load and cleared only by a pick, so any other
' way of closing reads as cancelled.
Imports System.IO

Public Class frmSelectLookup
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Base name of the lookup file, without the .txt extension.
    ''' </summary>
    Public DataName As String
    Public DisplayName As String
    ''' <summary>
    ''' Optional control that receives the picked text.
    ''' </summary>
    Public ReturnToControl As System.Windows.Forms.Control

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        If lstItem.SelectedIndex = -1 Then
            MsgBox("Click on an item to select.", MsgBoxStyle.OKOnly, "Info")
            Exit Sub
        End If

        If Not (ReturnToControl Is Nothing) Then
            ReturnToControl.Text = lstItem.Items.Item(lstItem.SelectedIndex)
        End If
        ' let other controls know about the return
        SelectedValue = lstItem.Items.Item(lstItem.SelectedIndex)
        CancelSelectLookup = False

        Me.Close()
    End Sub

    Private Sub frmSelectLookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lsPath As String
        Dim liFile As Integer
        Dim lsLine As String

        If Not (AppIcon Is Nothing) Then
            Me.Icon = AppIcon
        End If

        CancelSelectLookup = True

        lstItem.Items.Clear()

        lsPath = StripBackSlash(PathName(CurrentDatabasePath)) & "\" & DataName & ".txt"

        If Not File.Exists(lsPath) Then

            ' The empty file is created so later lookups on this name find a file.
            liFile = FreeFile()
            FileOpen(liFile, lsPath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            fo = fo + 1
            FileClose(liFile)
            fc = fc + 1

        Else

            liFile = FreeFile()
            FileOpen(liFile, lsPath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
            fo = fo + 1

            Do While Not EOF(liFile)

                lsLine = LineInput(liFile)

                ' Blank lines are not offered as choices.
                If lsLine <> "" Then lstItem.Items.Add(lsLine)

            Loop

            FileClose(liFile)
            fc = fc + 1

            If (lstItem.Items.Count > 0) Then

                ' The first item is preselected so Select works without clicking.
                lstItem.SetSelected(0, True)

            End If

            lstItem.Focus()

        End If

    End Sub

    Private Sub lstItem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstItem.DoubleClick
        ' Unlike Select, a double-click with nothing selected is ignored without a message.
        If lstItem.SelectedIndex = -1 Then
            Exit Sub
        End If

        If Not (ReturnToControl Is Nothing) Then
            ReturnToControl.Text = lstItem.Items.Item(lstItem.SelectedIndex)
        End If

        SelectedValue = lstItem.Items.Item(lstItem.SelectedIndex)
        CancelSelectLookup = False

        Me.Close()
    End Sub
End Class

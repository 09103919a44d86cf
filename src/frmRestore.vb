' Restores a collection's files from a backup folder the user picks into the current database
' folder. The folder box starts from the path saved for this database, and the chosen path is
' saved again before copying. Restore copies the data and index files first, then the lookup lists
' and images, reading record values from the data file. Each copy goes through CopyFile. Once the
' restore ends, the main form reloads its data and the dialog closes.
Imports System.IO

Public Class frmRestore
    Inherits System.Windows.Forms.Form

    Public ofrmMain2 As frmMain2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmRestore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lsBackupPath As String

        If Not (AppIcon Is Nothing) Then
            Me.Icon = AppIcon
        End If

        ' A bare backslash is treated as no saved path, so the box starts empty.
        lsBackupPath = GetBackupPath(CurrentDatabaseName)
        If lsBackupPath = "\" Then lsBackupPath = ""

        txtPath.Text = lsBackupPath

    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        If Trim(txtPath.Text) = "" Then
            MsgBox("Enter a path to restore from.", MsgBoxStyle.OKOnly, "Info")
            txtPath.Focus()
            Exit Sub
        End If

        ' The button stays disabled while copying so a second click cannot start a parallel
        ' restore; both exits below re-enable it.
        btnRestore.Enabled = False

        If Not Directory.Exists(txtPath.Text) Then
            MsgBox("The path you entered does not exist.", MsgBoxStyle.OKOnly, "Info")
            btnRestore.Enabled = True
            Exit Sub
        End If

        ' The path is stored before the restore runs, so it is kept even when the restore stops
        ' partway.
        SaveBackupPath(CurrentDatabaseName, txtPath.Text)

        Dim lbDone As Boolean = Restore(StripBackSlash(txtPath.Text), StripBackSlash(PathName(CurrentDatabasePath)))

        btnRestore.Enabled = True

        ' The main form reloads whether or not the restore finished, so it shows whatever files
        ' were copied.
        ofrmMain2.LoadData()
        If lbDone Then MsgBox("Restore complete.", MsgBoxStyle.OKOnly, "Info")

        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies in order: data, index, lookup lists, then the images named in the records. A copy
    ''' error the user declines to continue past closes the dialog. Returns False when the restore
    ''' stopped.
    ''' </summary>
    Private Function Restore(ByVal asFromPath As String, ByVal asToPath As String) As Boolean
        Dim loDataRec As DataRecord
        Dim i As Integer
        Dim loFieldDef As FieldDefinition
        Dim lsFromPath As String
        Dim lsToPath As String
        Dim lx As Exception
        Dim j As Integer
        Dim lsValue As String
        Dim lsFile As String


        ' data
        If Not CopyFile(CollectionType & "data.txt", asFromPath, asToPath) Then
            Me.Close()
            Return False
        End If

        ' index
        If Not CopyFile(CollectionType & "index.txt", asFromPath, asToPath) Then
            Me.Close()
            Return False
        End If

        ' lookup fields
        For i = 0 To aFieldDefinitions.Count - 1
            loFieldDef = aFieldDefinitions.Item(i)
            If loFieldDef.Lookup Then
                If Not CopyFile(loFieldDef.Name & ".txt", asFromPath, asToPath) Then
                    Me.Close()
                    Return False
                End If
            End If
        Next i

        lsFromPath = asFromPath & "\images"
        lsToPath = asToPath & "\images"

        ' Failing to create the images folder shows the error and stops without closing the
        ' dialog.
        If Not Directory.Exists(lsToPath) Then
            Try
                Directory.CreateDirectory(lsToPath)
            Catch lx
                ShowErrorMessage(lx)
                Return False
            End Try
        End If

        DataFileOpenRead()

        ' Records that DataFileReadRecord rejects are skipped, not treated as errors.
        Do While Not EOF(hDataIn)
            loDataRec = New DataRecord()
            If DataFileReadRecord(loDataRec, "", "") Then

                ' images
                For i = 0 To aFieldDefinitions.Count - 1
                    loFieldDef = aFieldDefinitions.Item(i)
                    If loFieldDef.Type = "image" Then
                        For j = 0 To loDataRec.Fields.Count - 1
                            lsValue = loDataRec.Fields.Item(j)

                            ' Record fields are name=value strings matched case-insensitively on
                            ' the name plus '='. For a field named Photo and a value
                            ' "photo=cat.jpg", the first 6 characters "photo=" match and lsFile
                            ' becomes "cat.jpg".
                            If Mid$(LCase(lsValue), 1, Len(loFieldDef.Name) + 1) = LCase(loFieldDef.Name) & "=" Then

                                lsFile = Mid$(lsValue, Len(loFieldDef.Name) + 2)
                                ' An image field with no file name is skipped.
                                If lsFile <> "" Then
                                    If Not CopyFile(lsFile, lsFromPath, lsToPath) Then
                                        ' The data file is still open here, so it is closed before
                                        ' the early return.
                                        DataFileClose()
                                        Me.Close()
                                        Return False
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next i

            End If
        Loop

        DataFileClose()
        Return True
    End Function

    ''' <summary>
    ''' A missing source file counts as success, so optional files such as unused lookup lists do
    ''' not stop the restore. An existing target is overwritten. On a copy error, the result of
    ''' ShowErrorMessageContinue decides whether Restore goes on.
    ''' </summary>
    Private Function CopyFile(ByVal asFile As String, ByVal asFromPath As String, ByVal asToPath As String) As Boolean
        Dim lx As Exception

        If File.Exists(asFromPath & "\" & asFile) Then
            Try
                File.Copy(asFromPath & "\" & asFile, asToPath & "\" & asFile, True)
            Catch lx
                Return ShowErrorMessageContinue(lx)
            End Try
        End If

        Return True
    End Function

    Private Sub btnLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookup.Click
        Dim loBrowse As New FolderBrowserDialog

        loBrowse.ShowNewFolderButton = True
        loBrowse.RootFolder = Environment.SpecialFolder.MyComputer
        loBrowse.Description = "Select Path to Restore From"
        loBrowse.ShowDialog()

        ' The text box changes only when the dialog returns a folder path.
        If loBrowse.SelectedPath <> "" Then
            txtPath.Text = loBrowse.SelectedPath
        End If
    End Sub
End Class

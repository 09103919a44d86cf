Option Strict On

Imports System.IO

Public Class frmBackup

	Private Sub frmBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If Not AppIcon Is Nothing Then
			Me.Icon = AppIcon
		End If

		Dim lsPath As String = GetBackupPath(CurrentDatabaseName)
		' A stored "\" counts as no saved path.
		If lsPath = "\" Then
			lsPath = ""
		End If

		' With no saved path, use a Backup\<CollectionType> folder beside the database.
		If lsPath = "" Then
			lsPath = StripBackSlash(PathName(CurrentDatabasePath)) & "\Backup\" & CollectionType
		End If

		txtPath.Text = lsPath

	End Sub

	Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackup.Click
		' --------------------------------------------------
		' Do a backup
		' --------------------------------------------------
		If Trim(txtPath.Text) = "" Then
			MsgBox("Enter a path to backup to.", MsgBoxStyle.OkOnly, "Info")
			txtPath.Focus()
			Return
		End If

		' Disabled so a second click can't start another backup. Every exit from this handler
		' enables it again.
		btnBackup.Enabled = False

		If Not Directory.Exists(txtPath.Text) Then
			If MsgBox("The path you entered does not exist.  Create it?", MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
				Try
					Directory.CreateDirectory(txtPath.Text)
				Catch ex As Exception
					ShowErrorMessage(ex)
					btnBackup.Enabled = True
					Return
				End Try
			Else
				btnBackup.Enabled = True
				Return
			End If
		End If

		' The path is remembered before copying, so it is kept even if the backup fails.
		SaveBackupPath(CurrentDatabaseName, txtPath.Text)

		' CopyFile puts its own "\" between folder and file name.
		Dim lbDone As Boolean = Backup(StripBackSlash(PathName(CurrentDatabasePath)), StripBackSlash(txtPath.Text))
		btnBackup.Enabled = True
		If lbDone Then MsgBox("Backup complete.", MsgBoxStyle.OkOnly, "Info")
		Me.Close()

	End Sub

	''' <summary>
	''' Copies the data file, then the index, the lookup files and the images. A False from CopyFile
	''' stops the backup and closes the window. Returns False when the backup stopped.
	''' </summary>
	Private Function Backup(ByVal asFromPath As String, ByVal asToPath As String) As Boolean
		' --------------------------------------------------
		' Copy the files to the backup path
		' --------------------------------------------------
		If Not CopyFile(CollectionType & "data.txt", asFromPath, asToPath) Then
			Me.Close()
			Return False
		End If
		If Not CopyFile(CollectionType & "index.txt", asFromPath, asToPath) Then
			Me.Close()
			Return False
		End If

		Dim lFieldDefinition As FieldDefinition
		Dim llPtr As Integer

		' Only lookup fields have a file of their own to copy.
		For llPtr = 0 To aFieldDefinitions.Count - 1
			lFieldDefinition = CType(aFieldDefinitions(llPtr), FieldDefinition)
			If lFieldDefinition.Lookup Then
				If Not CopyFile(lFieldDefinition.Name & ".txt", asFromPath, asToPath) Then
					Me.Close()
					Return False
				End If
			End If
		Next

		' Copy images
		Dim lsFromImagePath As String = asFromPath & "\images"
		Dim lsToImagePath As String = asToPath & "\images"

		' This folder is created even when no record has an image.
		If Not Directory.Exists(lsToImagePath) Then
			Try
				Directory.CreateDirectory(lsToImagePath)
			Catch ex As Exception
				ShowErrorMessage(ex)
				Return False
			End Try
		End If

		Dim lData As DataRecord
		Dim lsData As String
		Dim lsFieldName As String
		Dim lsFilename As String
		Dim llFieldPtr As Integer

		DataFileOpenRead()
		Do While Not EOF(hDataIn)
			lData = New DataRecord
			If DataFileReadRecord(lData, "", "") Then

				' Loop through the fields, check if it is an image field
				For llPtr = 0 To aFieldDefinitions.Count - 1
					lFieldDefinition = CType(aFieldDefinitions(llPtr), FieldDefinition)
					If lFieldDefinition.Type = "image" Then
						' Find the image respective field
						For llFieldPtr = 0 To lData.Fields.Count - 1
							lsData = CStr(lData.Fields(llFieldPtr))

							'Get the field name
							lsFieldName = LCase(Mid(lsData, 1, Len(lFieldDefinition.Name) + 1))

							If lsFieldName = LCase(lFieldDefinition.Name) & "=" Then
								' Field data
								lsFilename = Mid(lsData, Len(lFieldDefinition.Name) + 2)
								' An empty value means the record has no image.
								If lsFilename <> "" Then
									If Not CopyFile(lsFilename, lsFromImagePath, lsToImagePath) Then
										DataFileClose()
										Me.Close()
										Return False
									End If
								End If
							End If

						Next
					End If
				Next

			End If
		Loop
		DataFileClose()
		Return True

	End Function

	''' <summary>
	''' Returns True when the source file is absent or was copied. An existing backup copy is
	''' overwritten.
	''' </summary>
	Private Function CopyFile(ByVal asFile As String, ByVal asFromPath As String, ByVal asToPath As String) As Boolean
		' --------------------------------------------------
		' Don't copy if the file does not exist (this function is called
		' to copy all standard files such as lookup files, data and index
		' and those files may not be used).
		' --------------------------------------------------
		If File.Exists(asFromPath & "\" & asFile) Then
			Try
				File.Copy(asFromPath & "\" & asFile, asToPath & "\" & asFile, True)
			Catch ex As Exception
				Return ShowErrorMessageContinue(ex)
			End Try
		End If
		Return True
	End Function

	Private Sub btnLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookup.Click
		' --------------------------------------------------
		' Find the directories
		' --------------------------------------------------
		Dim loBrowse As New FolderBrowserDialog
		loBrowse.ShowNewFolderButton = True
		loBrowse.RootFolder = Environment.SpecialFolder.MyComputer
		loBrowse.Description = "Select Path to Backup To"
		loBrowse.ShowDialog()
		' An empty selection, as after Cancel, keeps the typed path.
		If loBrowse.SelectedPath <> "" Then
			txtPath.Text = loBrowse.SelectedPath
		End If
	End Sub
End Class

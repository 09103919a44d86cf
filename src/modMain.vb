Imports System.IO

''' <summary>
''' Start of the program, the globals every form shares, the settings and definition files and
''' the data file of the open collection.
''' </summary>
Public Module modMain

#Region " Variable Declarations "
	Public Const REGAPP As String = "Collect"

	Public aFieldDefinitions As New ArrayList
	Public AppName As String = ""
	Public ItemName As String = ""
	Public PluralItemName As String = ""
	Public CollectionType As String = ""
	Public VersionNumber As String = Application.ProductVersion
	Public AppIcon As Icon
	Public CurrentDatabasePath As String = ""
	Public CurrentDatabaseName As String = ""
	Public MultiItemDelimiter As String = ","
	Public AutoSizeFields As Boolean
	Public BoldOnEdit As Boolean
	Public DisableFieldsInSelectMode As Boolean = True

	' The current search. An empty name lists every item; "*" looks in every Searchable field.
	Public FindDataname As String = ""
	Public FindDatavalue As String = ""

	' The data file while it is open for reading, and the count of file opens and closes.
	Public hDataIn As Integer
	Public fo As Integer
	Public fc As Integer

	' What the lookup and item forms hand back.
	Public SelectedValue As String = ""
	Public CancelSelectLookup As Boolean
	Public aSelectedValues As New ArrayList
	Public CancelMultiSelectLookup As Boolean
	Public LastItemAdded As String = ""
#End Region

	Public Sub Main(ByVal asArgs() As String)
		Dim lsPath As String = ""
		Dim lfrmMain2 As frmMain2

		' The collection on the command line, else the one opened last, else ask.
		If asArgs.Length > 0 Then lsPath = asArgs(0)
		If lsPath = "" Then
			lsPath = GetDatabaseDefinition(GetSettingFromFile(REGAPP, "Settings", "LastDatabase", "")).Path
		End If
		If lsPath = "" OrElse Not File.Exists(lsPath) Then
			Dim loOpen As New OpenFileDialog
			loOpen.Filter = "Collections (*.def)|*.def"
			If loOpen.ShowDialog() <> DialogResult.OK Then Exit Sub
			lsPath = loOpen.FileName
		End If

		lfrmMain2 = StartCollect(lsPath)
		If lfrmMain2 Is Nothing Then Exit Sub
		Application.Run(lfrmMain2)
	End Sub

	''' <summary>
	''' Loads the definitions of asPath and shows the main window on that collection. Returns
	''' Nothing when the collection can't be opened.
	''' </summary>
	Public Function StartCollect(ByVal asPath As String) As frmMain2
		If Not LoadDefinitionFile(asPath) Then Return Nothing
		Dim lfrmMain2 As New frmMain2
		lfrmMain2.Show()
		lfrmMain2.OpenCollection()
		Return lfrmMain2
	End Function

#Region " Definition file "
	''' <summary>
	''' Reads the [Collection] and [FieldN] sections of a .def file into the globals. A collection
	''' with a password opens only when it is given; otherwise nothing changes and False returns.
	''' </summary>
	Public Function LoadDefinitionFile(ByVal asPath As String) As Boolean
		asPath = Path.GetFullPath(asPath)
		Dim lsPassword As String = GetIniValue(asPath, "Collection", "Password", "")
		If lsPassword <> "" Then
			If InputBox("Password for " & Path.GetFileNameWithoutExtension(asPath) & ":", "Password") <> lsPassword Then
				MsgBox("Wrong password.", MsgBoxStyle.OkOnly, "Info")
				Return False
			End If
		End If

		CurrentDatabasePath = asPath
		CurrentDatabaseName = Path.GetFileNameWithoutExtension(asPath)
		AppName = GetIniValue(asPath, "Collection", "AppName", "Collect")
		ItemName = GetIniValue(asPath, "Collection", "ItemName", "Item")
		PluralItemName = GetIniValue(asPath, "Collection", "PluralItemName", ItemName & "s")
		CollectionType = GetIniValue(asPath, "Collection", "CollectionType", "collect")
		MultiItemDelimiter = GetIniValue(asPath, "Collection", "MultiItemDelimiter", ",")
		AutoSizeFields = CBool(GetIniValue(asPath, "Collection", "AutoSizeFields", "False"))
		BoldOnEdit = CBool(GetIniValue(asPath, "Collection", "BoldOnEdit", "False"))
		DisableFieldsInSelectMode = CBool(GetIniValue(asPath, "Collection", "DisableFieldsInSelectMode", "True"))
		FindDataname = ""
		FindDatavalue = ""

		AppIcon = Nothing
		Dim lsIcon As String = StripBackSlash(PathName(asPath)) & "\" & CollectionType & ".ico"
		If File.Exists(lsIcon) Then AppIcon = New Icon(lsIcon)

		' Field1, Field2, ... until a section has no Name.
		Dim fld As FieldDefinition
		Dim lsSection As String
		Dim liImages As Integer = 0
		aFieldDefinitions.Clear()
		Do
			lsSection = "Field" & CStr(aFieldDefinitions.Count + 1)
			If GetIniValue(asPath, lsSection, "Name", "") = "" Then Exit Do
			fld = New FieldDefinition
			fld.Name = GetIniValue(asPath, lsSection, "Name", "")
			fld.DisplayName = GetIniValue(asPath, lsSection, "DisplayName", fld.Name)
			fld.PluralName = GetIniValue(asPath, lsSection, "PluralName", fld.DisplayName)
			fld.Type = LCase(GetIniValue(asPath, lsSection, "Type", "string"))
			fld.Len = CInt(GetIniValue(asPath, lsSection, "Len", "10"))
			fld.Lookup = CBool(GetIniValue(asPath, lsSection, "Lookup", "False"))
			fld.AllowMultiple = CBool(GetIniValue(asPath, lsSection, "AllowMultiple", "False"))
			fld.UpperCase = CBool(GetIniValue(asPath, lsSection, "UpperCase", "False"))
			fld.Required = CBool(GetIniValue(asPath, lsSection, "Required", "False"))
			fld.Searchable = CBool(GetIniValue(asPath, lsSection, "Searchable", "False"))
			fld.Defaults = GetIniValue(asPath, lsSection, "Defaults", "")
			fld.StatusMessage = GetIniValue(asPath, lsSection, "StatusMessage", "")
			fld.DisplayColumn = CInt(GetIniValue(asPath, lsSection, "DisplayColumn", "1"))
			fld.DisplayPage = CInt(GetIniValue(asPath, lsSection, "DisplayPage", "1"))
			fld.DisplayOrder = GetIniValue(asPath, lsSection, "DisplayOrder", CStr(aFieldDefinitions.Count + 1))
			If fld.Type = "image" Then
				fld.ImageIndex = liImages
				liImages = liImages + 1
			End If
			aFieldDefinitions.Add(fld)
		Loop

		' Remember the collection, and that it was opened last.
		Dim ldd As DatabaseDefinition = GetDatabaseDefinition(CurrentDatabaseName)
		ldd.Path = asPath
		SaveDatabaseDefinition(ldd)
		SaveSettingToFile(REGAPP, "Settings", "LastDatabase", CurrentDatabaseName)
		Return True
	End Function

	''' <summary>
	''' The value of asKey in [asSection] of an INI file, or asDefault. Names match in any case.
	''' </summary>
	Public Function GetIniValue(ByVal asFile As String, ByVal asSection As String, ByVal asKey As String, ByVal asDefault As String) As String
		Dim lsSection As String = ""
		Dim lsLine As String
		If Not File.Exists(asFile) Then Return asDefault
		For Each lsLine In File.ReadAllLines(asFile)
			lsLine = Trim(lsLine)
			If Left(lsLine, 1) = "[" Then
				lsSection = Trim(Replace(Replace(lsLine, "[", ""), "]", ""))
			ElseIf LCase(lsSection) = LCase(asSection) And IniKey(lsLine) = LCase(asKey) Then
				Return Trim(Mid(lsLine, InStr(lsLine, "=") + 1))
			End If
		Next
		Return asDefault
	End Function

	''' <summary>
	''' Writes asKey=asValue into [asSection] of an INI file, replacing the key where it stands,
	''' else adding it at the end of the section, else adding the section.
	''' </summary>
	Public Sub SaveIniValue(ByVal asFile As String, ByVal asSection As String, ByVal asKey As String, ByVal asValue As String)
		Dim laLines As New ArrayList
		Dim lsLine As String
		Dim liInsert As Integer = -1
		Dim i As Integer
		If File.Exists(asFile) Then
			laLines.AddRange(File.ReadAllLines(asFile))
		Else
			Directory.CreateDirectory(Path.GetDirectoryName(asFile))
		End If
		For i = 0 To laLines.Count - 1
			lsLine = Trim(CStr(laLines(i)))
			If Left(lsLine, 1) = "[" Then
				' Past the end of the section without finding the key.
				If liInsert >= 0 Then Exit For
				If LCase(Trim(Replace(Replace(lsLine, "[", ""), "]", ""))) = LCase(asSection) Then liInsert = i + 1
			ElseIf liInsert >= 0 And IniKey(lsLine) = LCase(asKey) Then
				laLines(i) = asKey & "=" & asValue
				liInsert = -2
				Exit For
			ElseIf liInsert >= 0 And lsLine <> "" Then
				liInsert = i + 1
			End If
		Next
		If liInsert = -1 Then
			laLines.Add("[" & asSection & "]")
			liInsert = laLines.Count
		End If
		If liInsert >= 0 Then laLines.Insert(liInsert, asKey & "=" & asValue)
		File.WriteAllLines(asFile, CType(laLines.ToArray(GetType(String)), String()))
	End Sub

	''' <summary>
	''' The key of a "key=value" line in lower case, or "" for any other line.
	''' </summary>
	Private Function IniKey(ByVal asLine As String) As String
		If InStr(asLine, "=") < 2 Then Return ""
		Return LCase(Trim(Left(asLine, InStr(asLine, "=") - 1)))
	End Function
#End Region

#Region " Settings file "
	''' <summary>
	''' Settings live in asApp.ini in the user's application data folder.
	''' </summary>
	Public Function GetSettingFromFile(ByVal asApp As String, ByVal asSection As String, ByVal asKey As String, ByVal asDefault As String) As String
		Return GetIniValue(SettingsFile(asApp), asSection, asKey, asDefault)
	End Function

	Public Sub SaveSettingToFile(ByVal asApp As String, ByVal asSection As String, ByVal asKey As String, ByVal asValue As String)
		SaveIniValue(SettingsFile(asApp), asSection, asKey, asValue)
	End Sub

	Private Function SettingsFile(ByVal asApp As String) As String
		Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), asApp & ".ini")
	End Function

	''' <summary>
	''' A collection's entry in the settings file, by its name.
	''' </summary>
	Public Function GetDatabaseDefinition(ByVal asName As String) As DatabaseDefinition
		Dim ldd As New DatabaseDefinition
		ldd.Name = asName
		If asName = "" Then Return ldd
		ldd.Path = GetSettingFromFile(REGAPP, "Database." & asName, "Path", "")
		ldd.BackupPath = GetSettingFromFile(REGAPP, "Database." & asName, "BackupPath", "")
		Return ldd
	End Function

	Public Sub SaveDatabaseDefinition(ByVal adb As DatabaseDefinition)
		SaveSettingToFile(REGAPP, "Database." & adb.Name, "Name", adb.Name)
		SaveSettingToFile(REGAPP, "Database." & adb.Name, "Path", adb.Path)
		SaveSettingToFile(REGAPP, "Database." & adb.Name, "BackupPath", adb.BackupPath)
	End Sub

	Public Function GetBackupPath(ByVal asName As String) As String
		Return GetDatabaseDefinition(asName).BackupPath
	End Function

	Public Sub SaveBackupPath(ByVal asName As String, ByVal asPath As String)
		Dim ldd As DatabaseDefinition = GetDatabaseDefinition(asName)
		ldd.BackupPath = asPath
		SaveDatabaseDefinition(ldd)
	End Sub
#End Region

#Region " Data file "
	''' <summary>
	''' Opens the data file into hDataIn, creating it empty when it is missing.
	''' </summary>
	Public Sub DataFileOpenRead()
		Dim lsPath As String = StripBackSlash(PathName(CurrentDatabasePath)) & "\" & CollectionType & "data.txt"
		If Not File.Exists(lsPath) Then
			hDataIn = FreeFile()
			FileOpen(hDataIn, lsPath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
			fo = fo + 1
			FileClose(hDataIn)
			fc = fc + 1
		End If
		hDataIn = FreeFile()
		FileOpen(hDataIn, lsPath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
		fo = fo + 1
	End Sub

	Public Sub DataFileClose()
		FileClose(hDataIn)
		fc = fc + 1
	End Sub

	''' <summary>
	''' Reads the next line of the data file into dr. With a find name the record must hold the
	''' find value (in any case) in that field, or in any Searchable field for "*"; else dr.Fields
	''' is left empty and False returns. A blank line also returns False.
	''' </summary>
	Public Function DataFileReadRecord(ByVal dr As DataRecord, ByVal asFindName As String, ByVal asFindValue As String) As Boolean
		Dim loRecord As DataRecord = RecordFromLine(LineInput(hDataIn))
		Dim fld As FieldDefinition
		dr.Name = loRecord.Name
		dr.Fields = loRecord.Fields
		If asFindName = "" Then Return dr.Fields.Count > 0
		For Each fld In aFieldDefinitions
			If (asFindName = "*" And fld.Searchable) Or LCase(fld.Name) = LCase(asFindName) Then
				If InStr(1, GetFieldValue(dr, fld.Name), asFindValue, CompareMethod.Text) > 0 Then Return True
			End If
		Next
		dr.Fields = New ArrayList
		Return False
	End Function

	''' <summary>
	''' A data file line holds the fields as Name=value joined by a Tab, with "\n" for a line break
	''' and "\\" for a backslash.
	''' </summary>
	Private Function RecordFromLine(ByVal asLine As String) As DataRecord
		Dim loRecord As New DataRecord
		Dim lsField As String
		loRecord.Fields = New ArrayList
		For Each lsField In Split(asLine, vbTab)
			If lsField <> "" Then loRecord.Fields.Add(Text.RegularExpressions.Regex.Replace(lsField, "\\[\\n]", Function(m) If(m.Value = "\n", vbCrLf, "\")))
		Next
		loRecord.Name = ""
		If aFieldDefinitions.Count > 0 Then loRecord.Name = GetFieldValue(loRecord, CType(aFieldDefinitions(0), FieldDefinition).Name)
		Return loRecord
	End Function

	''' <summary>
	''' The value of the field asName in a record, or "" when it has none.
	''' </summary>
	Public Function GetFieldValue(ByVal adr As DataRecord, ByVal asName As String) As String
		Dim lsField As String
		For Each lsField In adr.Fields
			If LCase(Left(lsField, Len(asName) + 1)) = LCase(asName & "=") Then Return Mid(lsField, Len(asName) + 2)
		Next
		Return ""
	End Function

	''' <summary>
	''' Writes one item: adds adr when asOldName is "", replaces the item asOldName with adr, or
	''' deletes the item asOldName when adr is Nothing. The index file is kept in step.
	''' </summary>
	Public Sub DataFileWriteRecord(ByVal asOldName As String, ByVal adr As DataRecord)
		Dim lsFiles As String = StripBackSlash(PathName(CurrentDatabasePath)) & "\" & CollectionType
		Dim lsLine As String = ""
		Dim lsName As String = ""
		If Not adr Is Nothing Then
			lsLine = Replace(Replace(Replace(Replace(Join(adr.Fields.ToArray(), vbTab), "\", "\\"), vbCrLf, "\n"), vbLf, "\n"), vbCr, "")
			lsName = adr.Name
		End If
		ReplaceLine(lsFiles & "data.txt", asOldName, lsLine, True)
		' A missing index is rebuilt from the data file when the list loads.
		If File.Exists(lsFiles & "index.txt") Then ReplaceLine(lsFiles & "index.txt", asOldName, lsName, False)
	End Sub

	''' <summary>
	''' Rewrites a file with the line of asOldName (the item's ID, or the whole line when
	''' abRecords is False) replaced by asNewLine, dropped when asNewLine is "", or asNewLine
	''' appended when there is no such line.
	''' </summary>
	Private Sub ReplaceLine(ByVal asPath As String, ByVal asOldName As String, ByVal asNewLine As String, ByVal abRecords As Boolean)
		Dim laLines As New ArrayList
		Dim lsLine As String
		Dim lbFound As Boolean = False
		Dim liFile As Integer
		If File.Exists(asPath) Then
			liFile = FreeFile()
			FileOpen(liFile, asPath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
			fo = fo + 1
			Do While Not EOF(liFile)
				lsLine = LineInput(liFile)
				If asOldName <> "" And Not lbFound And If(abRecords, RecordFromLine(lsLine).Name, lsLine) = asOldName Then
					lbFound = True
					If asNewLine <> "" Then laLines.Add(asNewLine)
				ElseIf lsLine <> "" Then
					laLines.Add(lsLine)
				End If
			Loop
			FileClose(liFile)
			fc = fc + 1
		End If
		If Not lbFound And asNewLine <> "" Then laLines.Add(asNewLine)
		liFile = FreeFile()
		FileOpen(liFile, asPath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
		fo = fo + 1
		For Each lsLine In laLines
			PrintLine(liFile, lsLine)
		Next
		FileClose(liFile)
		fc = fc + 1
	End Sub
#End Region

#Region " Lookup files "
	''' <summary>
	''' The non-blank lines of the lookup file asDataName.txt of the collection.
	''' </summary>
	Public Function ReadLookupFile(ByVal asDataName As String) As ArrayList
		Dim laItems As New ArrayList
		Dim lsPath As String = StripBackSlash(PathName(CurrentDatabasePath)) & "\" & asDataName & ".txt"
		Dim liFile As Integer
		Dim lsLine As String
		If Not File.Exists(lsPath) Then Return laItems
		liFile = FreeFile()
		FileOpen(liFile, lsPath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
		fo = fo + 1
		Do While Not EOF(liFile)
			lsLine = LineInput(liFile)
			If lsLine <> "" Then laItems.Add(lsLine)
		Loop
		FileClose(liFile)
		fc = fc + 1
		Return laItems
	End Function

	''' <summary>
	''' Appends asItem to the lookup file. With abCheckExists an item already in the file, in any
	''' case, is refused with a message and False returns.
	''' </summary>
	Public Function AddItemToLookupFile(ByVal asDataName As String, ByVal asItem As String, ByVal abCheckExists As Boolean) As Boolean
		Dim lsItem As String
		Dim liFile As Integer
		If abCheckExists Then
			For Each lsItem In ReadLookupFile(asDataName)
				If LCase(Trim(lsItem)) = LCase(Trim(asItem)) Then
					MsgBox("""" & asItem & """ is already in the list.", MsgBoxStyle.OkOnly, "Info")
					Return False
				End If
			Next
		End If
		liFile = FreeFile()
		FileOpen(liFile, StripBackSlash(PathName(CurrentDatabasePath)) & "\" & asDataName & ".txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
		fo = fo + 1
		PrintLine(liFile, asItem)
		FileClose(liFile)
		fc = fc + 1
		Return True
	End Function
#End Region

#Region " General Subroutines "
	Public Function StripBackSlash(ByVal s As String) As String
		Do While Right(s, 1) = "\"
			s = Left(s, Len(s) - 1)
		Loop
		Return s
	End Function

	''' <summary>
	''' The folder part of a path, with either kind of slash.
	''' </summary>
	Public Function PathName(ByVal asPath As String) As String
		Dim i As Integer = InStrRev(Replace(asPath, "/", "\"), "\")
		If i = 0 Then Return ""
		Return Left(asPath, i - 1)
	End Function

	Public Function Proper(ByVal s As String) As String
		Return StrConv(s, VbStrConv.ProperCase)
	End Function

	''' <summary>
	''' Keeps the digits, the sign and the decimal separator, e.g. "$1,234.50" gives "1234.50".
	''' </summary>
	Public Function StripAlpha(ByVal s As String) As String
		Dim lsResult As String = ""
		Dim lsDecimal As String = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
		Dim lsChar As String
		For Each lsChar In s
			If Char.IsDigit(CChar(lsChar)) Or lsChar = "-" Or lsChar = lsDecimal Then lsResult = lsResult & lsChar
		Next
		Return lsResult
	End Function

	Public Function ReplaceUnderscoresWithSpaces(ByVal s As String) As String
		Return Replace(s, "_", " ")
	End Function

	Public Sub ShowErrorMessage(ByVal ex As Exception)
		MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Error")
	End Sub

	Public Function ShowErrorMessageContinue(ByVal ex As Exception) As Boolean
		Return MsgBox(ex.Message & vbCrLf & "Continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Error") = MsgBoxResult.Yes
	End Function

	''' <summary>
	''' Opens a file or an address with the desktop's program for it. Mono's shell execute does
	''' not reach the desktop's opener on Linux, so xdg-open is then run directly.
	''' </summary>
	Public Sub ShellOpen(ByVal asTarget As String)
		Try
			Process.Start(asTarget)
		Catch ex As System.ComponentModel.Win32Exception
			Process.Start("xdg-open", """" & asTarget & """")
		End Try
	End Sub

	''' <summary>
	''' The number that ends a control name ("txt12" gives 12), or -1 when there is none.
	''' </summary>
	Public Function GetControlNumber(ByVal asName As String) As Integer
		Dim i As Integer = Len(asName)
		Do While i > 0 AndAlso Char.IsDigit(asName, i - 1)
			i = i - 1
		Loop
		If i = Len(asName) Then Return -1
		Return CInt(Mid(asName, i + 1))
	End Function
#End Region

End Module

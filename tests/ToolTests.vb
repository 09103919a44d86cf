''' <summary>
''' Open, backup, restore, start over, password, editing the definitions, help, debug, random
''' data and exit.
''' </summary>
Public Class ToolTests
    Inherits UiTest

    ''' <summary>
    ''' The lines the xdg-open stand-in was asked to open, once there are aiCount of them.
    ''' </summary>
    Private Function Opened(ByVal aiCount As Integer) As String()
        ' Polls up to 50 × 100 ms until the file holds aiCount lines, then reads it regardless, so
        ' missing lines fail the assertion instead of hanging; a file that never appears makes
        ' ReadAllLines throw.
        Dim lsFile As String = Path.Combine(Folder, "opened.txt")
        For i As Integer = 1 To 50
            If File.Exists(lsFile) AndAlso File.ReadAllLines(lsFile).Length >= aiCount Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllLines(lsFile)
    End Function

    Public Sub New()
        ' Runs after the base constructor has set Folder; setting the variable in the process
        ' environment passes it to programs started from the test.
        Environment.SetEnvironmentVariable("COLLECT_OPENED", Path.Combine(Folder, "opened.txt"))
    End Sub

    <Fact>
    Public Sub OpenShowsAnotherCollectionAndRemembersIt()
        Dim lsOther As String = Path.Combine(Folder, "other", "Other.def")
        Directory.CreateDirectory(Path.GetDirectoryName(lsOther))
        ' The other collection defines two fields and has no data file, so it opens with an empty
        ' list.
        File.WriteAllText(lsOther, "[Collection]" & vbLf & "CollectionType=other" & vbLf & "[Field1]" & vbLf & "Name=Code" & vbLf & "[Field2]" & vbLf & "Name=Name" & vbLf)
        Answer(OpenFile(lsOther))
        Main.mnuOpenDb.PerformClick()
        Assert.Equal("Collect (Other)", Main.Text)
        Assert.Equal("Name", Field("lbl", 1).Text)
        ' With two fields there are only labels 0 and 1.
        Assert.Null(Field("lbl", 2))
        Assert.Equal("", ListItems())
        ' The title and LastDatabase both carry the name Other, as in the file name.
        Assert.Equal("Other", GetSettingFromFile(REGAPP, "Settings", "LastDatabase", ""))
    End Sub

    <Fact>
    Public Sub BackupCopiesTheCollectionToTheFolderTyped()
        Dim lsBackup As String = Path.Combine(Folder, "backup")
        WritePng(Path.Combine(Folder, "images", "A1_Picture.png"))
        ' A1's picture points to a PNG file, so the backup must also copy the images folder.
        File.WriteAllText(Data, Replace(Items, "Picture=", "Picture=A1_Picture.png"))
        Answer(Sub(f)
                   ' A path of only a space is refused first; the real path does not exist yet, so
                   ' the Yes answer creates it.
                   CType(f, frmBackup).txtPath.Text = " "
                   ClickButton(f, "Backup")
                   CType(f, frmBackup).txtPath.Text = lsBackup
                   ClickButton(f, "Backup")
               End Sub, Click("OK"), Click("Yes"), Click("OK"))
        Main.mnuBackup.PerformClick()
        Assert.Equal("Enter a path to backup to.|The path you entered does not exist.  Create it?|Backup complete.", Join(Messages.ToArray(), "|"))
        ' Compares the data, index, both lookup files and the picture with their copies.
        For Each lsFile As String In New String() {"sampledata.txt", "sampleindex.txt", "Category.txt", "Colors.txt", Path.Combine("images", "A1_Picture.png")}
            Assert.Equal(File.ReadAllText(Path.Combine(Folder, lsFile)), File.ReadAllText(Path.Combine(lsBackup, lsFile)))
        Next
        ' The path used is remembered for this collection.
        Assert.Equal(lsBackup, GetBackupPath("Sample"))
        Directory.Delete(Path.Combine(lsBackup, "images"), True)
        ' A plain file now sits where the images folder would be copied to.
        File.WriteAllText(Path.Combine(lsBackup, "images"), "")
        ' The dialog's path is already filled in from the remembered one, so clicking Backup is
        ' enough.
        Answer(Click("Backup"), Click("OK"))
        Main.mnuBackup.PerformClick()
        ' The second backup shows exactly one more message, which the OK answer dismisses.
        Assert.Equal(4, Messages.Count)
    End Sub

    <Fact>
    Public Sub RestoreCopiesTheBackupBackAndReloadsTheList()
        Dim lsBackup As String = Path.Combine(Folder, "backup")
        Dim lsShown As String = ""
        ' The backup holds a single item, Z9, with its picture, so a successful restore is easy to
        ' see in the list.
        WritePng(Path.Combine(lsBackup, "images", "Z9_Picture.png"))
        File.WriteAllText(Path.Combine(lsBackup, "sampledata.txt"), "ID=Z9" & vbTab & "Picture=Z9_Picture.png" & vbLf)
        File.WriteAllText(Path.Combine(lsBackup, "sampleindex.txt"), "Z9" & vbLf)
        ' The remembered path is what the restore dialog shows first (checked below).
        SaveBackupPath("Sample", lsBackup)
        Answer(Sub(f)
                   lsShown = CType(f, frmRestore).txtPath.Text
                   ' A folder that does not exist is refused with a message before the real path
                   ' is restored.
                   CType(f, frmRestore).txtPath.Text = Path.Combine(Folder, "nowhere")
                   ClickButton(f, "Restore")
                   CType(f, frmRestore).txtPath.Text = lsShown
                   ClickButton(f, "Restore")
               End Sub, Click("OK"), Click("OK"))
        Main.mnuRestore.PerformClick()
        Assert.Equal(lsBackup, lsShown)
        Assert.Equal("The path you entered does not exist.|Restore complete.", Join(Messages.ToArray(), "|"))
        Assert.Equal("Z9", ListItems())
        Assert.True(File.Exists(Path.Combine(Folder, "images", "Z9_Picture.png")))
        Directory.Delete(Path.Combine(Folder, "images"), True)
        ' A plain file now takes the place of the images folder that the restore copies pictures
        ' into.
        File.WriteAllText(Path.Combine(Folder, "images"), "")
        Answer(Click("Restore"), Click("OK"))
        Main.mnuRestore.PerformClick()
        ' The second restore adds exactly one message.
        Assert.Equal(3, Messages.Count)
    End Sub

    <Fact>
    Public Sub StartOverEmptiesTheCollection()
        ' Answering No leaves every item in place.
        Answer(Click("No"))
        Main.mnuStartOver.PerformClick()
        Assert.Equal("A1,B2,C3", ListItems())
        Answer(Click("Yes"))
        Main.mnuStartOver.PerformClick()
        Assert.Equal("", ListItems())
        Assert.Equal("Items: 0", Main.StatusBarPanel1.Text)
        ' Yes empties the data file as well as the list.
        Assert.Equal("", File.ReadAllText(Data))
    End Sub

    <Fact>
    Public Sub APasswordIsAskedForWhenTheCollectionOpens()
        ' Two different entries are refused, and no password is stored.
        Answer(Reply("secret"), Reply("other"), Click("OK"))
        Main.mnuSetPassword.PerformClick()
        Assert.Equal("", GetIniValue(Def, "Collection", "Password", ""))
        ' The same entry twice stores the password.
        Answer(Reply("secret"), Reply("secret"))
        Main.mnuSetPassword.PerformClick()
        ' These four answers serve the two clicks below in order: a cancelled prompt leads to the
        ' question "Remove the password?", answered No, and a new password whose confirmation is
        ' cancelled is not stored, so "secret" stays.
        Answer(Click("Cancel"), Click("No"), Reply("new"), Click("Cancel"))
        Main.mnuSetPassword.PerformClick()
        Main.mnuSetPassword.PerformClick()
        Assert.Equal("secret", GetIniValue(Def, "Collection", "Password", ""))
        Answer(Reply("wrong"), Click("OK"))
        ' After a wrong password and its message, StartCollect gives back Nothing instead of a
        ' window.
        Assert.Null(StartCollect(Def))
        Answer(Reply("secret"))
        Assert.NotNull(StartCollect(Def))
        ' An empty reply asks whether to remove the password, and Yes removes it; the start below
        ' then asks nothing, since an unanswered window would be recorded as unexpected and fail
        ' the test in Dispose.
        Answer(Reply(""), Click("Yes"))
        Main.mnuSetPassword.PerformClick()
        Assert.NotNull(StartCollect(Def))
        Assert.Equal("The two passwords differ.|Remove the password?|Wrong password.|Remove the password?", Join(Messages.ToArray(), "|"))
    End Sub

    <Fact>
    Public Sub EditDefinitionFileOpensItInTheEditor()
        Main.mnuEditDefFile.PerformClick()
        ' The definition file's full path is the first line written to the opened file.
        Assert.Equal(Def, Opened(1)(0))
        ' Adding an eleventh field to the definition shows a new label, number 10, after the
        ' restart.
        SaveIniValue(Def, "Field11", "Name", "Extra")
        Main = StartCollect(Def)
        Assert.Equal("Extra", Field("lbl", 10).Text)
    End Sub

    <Fact>
    Public Sub HelpAboutAndUpgradeOpenTheirPages()
        Dim lsAbout As String = ""
        Answer(Sub(f)
                   lsAbout = CType(f, frmAbout).lblCopy.Text
                   ' Raises the link's click with no link object, as a click on the label would.
                   Raise(CType(f, frmAbout).lnkURL, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
                   ClickButton(f, "OK")
               End Sub)
        Main.mnuHelpContents.PerformClick()
        Main.mnuAbout.PerformClick()
        Main.mnuUpgrade.PerformClick()
        Assert.Equal("Collect.  Version 1.0.0 Copyright 2005-" & CStr(Now.Year) & " Contoso Labs.  All rights reserved.", lsAbout)
        ' The three pages are opened by separate processes, so their lines can arrive in any order
        ' and are sorted before comparing.
        Assert.Equal(New String() {Path.Combine(Application.StartupPath, "Collect.htm"), "http://www.contoso.example", "http://www.vendor.example/upgrade/sample.html"}, Opened(3).OrderBy(Function(s) s).ToArray())
        Assert.Contains("F10", File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Collect.htm")))
    End Sub

    <Fact>
    Public Sub DebugShowsFileOpensAndClosesUntilUnticked()
        Main.mnuDebug.PerformClick()
        ' Ticking Debug starts the timer that writes the counters into the second status panel.
        Assert.True(Main.mnuDebug.Checked And Main.timerDebug.Enabled)
        Dim ldEnd As Date = Now.AddSeconds(3)
        ' Events are pumped for up to 3 seconds so the timer can tick and fill the panel.
        Do While Main.StatusBarPanel2.Text = "" And Now < ldEnd
            Application.DoEvents()
        Loop
        ' The panel shows the open and close counters as they stand at that moment.
        Assert.Equal("File opens: " & CStr(fo) & "  closes: " & CStr(fc), Main.StatusBarPanel2.Text)
        Main.mnuDebug.PerformClick()
        Assert.False(Main.mnuDebug.Checked Or Main.timerDebug.Enabled)
    End Sub

    <Fact>
    Public Sub RandomDataAddsItemsWithValuesOfEachFieldsType()
        ' Five random items plus the three sample items make eight, and eight distinct list
        ' entries mean no ID was repeated.
        Answer(Reply("5"))
        Main.mnuCreateRandomData.PerformClick()
        Assert.Equal(8, Main.lstItem.Items.Count)
        Assert.Equal(8, Main.lstItem.Items.Cast(Of String)().Distinct().Count())
        ' Skips the three sample lines, so only the random ones are checked.
        For Each lsLine As String In File.ReadAllLines(Data).Skip(3)
            ' Each data line is split on tabs into "Name=value" entries, the form GetFieldValue
            ' reads.
            Dim loRecord As New DataRecord With {.Fields = New ArrayList(Split(lsLine, vbTab))}
            Assert.True(IsDate(GetFieldValue(loRecord, "Acquired")) And IsNumeric(GetFieldValue(loRecord, "Quantity")))
            ' Random values for lookup fields come from the lists: category from the four
            ' categories, color from Colors.txt.
            Assert.Contains(GetFieldValue(loRecord, "Category"), "Books,Coins,Stamps,Toys".Split(","c))
            Assert.Contains(GetFieldValue(loRecord, "Colors"), "Blue,Green,Red".Split(","c))
            Assert.Contains(GetFieldValue(loRecord, "Signed"), "True,False".Split(","c))
            ' Random titles come out in upper case.
            Assert.Equal(UCase(GetFieldValue(loRecord, "Title")), GetFieldValue(loRecord, "Title"))
            ' A price must contain something beyond letters, so it cannot be empty or made of
            ' letters only.
            Assert.NotEqual(0, StripAlpha(GetFieldValue(loRecord, "Price")).Length)
        Next
    End Sub

    <Fact>
    Public Sub ExitSavesTheWindowForTheNextStart()
        Main.WindowState = FormWindowState.Normal
        ' Sets a normal window of a known size so that Exit has values to save.
        Main.Size = New Size(700, 500)
        Main.mnuExit.PerformClick()
        ' Exit hides the window and writes its state and width to the settings file for the next
        ' start.
        Assert.False(Main.Visible)
        Assert.Equal("normal", GetSettingFromFile(REGAPP, "Settings", "frmMain2.windowstate", ""))
        Assert.Equal("700", GetSettingFromFile(REGAPP, "Settings", "frmMain2.width", ""))
    End Sub
End Class

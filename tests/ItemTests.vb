''' <summary>
''' Add, edit, cancel, refused saves, delete, copy, moving and field entry.
''' </summary>
Public Class ItemTests
    Inherits UiTest

    ''' <summary>
    ''' Matches "ID=" plus the tab that follows the value, so an ID that is a prefix of a longer one
    ''' is not matched. It returns an empty string when no line matches, which the delete test
    ''' checks.
    ''' </summary>
    Private Function DataLine(ByVal asId As String) As String
        For Each lsLine As String In File.ReadAllLines(Data)
            If lsLine.StartsWith("ID=" & asId & vbTab) Then Return lsLine
        Next
        Return ""
    End Function

    <Fact>
    Public Sub AddSavesANewItemWithItsDefaults()
        ' Add clears the ID, preloads quantity field 6 with 1, and disables the item list until
        ' the edit ends. The title is stored upper-cased ("fourth" becomes "FOURTH"). Empty fields
        ' are still written as a key with no value, and the new ID becomes the fourth line of the
        ' index file.
        Tool("Add")
        Assert.Equal("ADD", Mode)
        Assert.Equal("", Field("txt", 0).Text)
        Assert.Equal("1", Field("txt", 6).Text)
        Assert.True(Field("txt", 0).Enabled And Not Main.lstItem.Enabled)
        Type(Field("txt", 0), "D4")
        Field("txt", 1).Focus()
        Field("txt", 1).Text = "fourth"
        Press(Main, Keys.F10)
        Assert.Equal("SELECT", Mode)
        Assert.Equal("A1,B2,C3,D4", ListItems())
        Assert.Equal("D4", Main.lstItem.SelectedItem)
        Assert.Contains("Title=FOURTH" & vbTab & "Category=" & vbTab & "Colors=" & vbTab, DataLine("D4"))
        Assert.Contains("Quantity=1" & vbTab & "Signed=False", DataLine("D4"))
        Assert.Equal("D4", File.ReadAllLines(Path.Combine(Folder, "sampleindex.txt"))(3))
    End Sub

    <Fact>
    Public Sub EditKeepsThePlaceAndTheNewValuesShowAfterARestart()
        ' Enter on the list starts Edit, and the Save button ends it like F10 does. The note holds
        ' backslashes, a literal "\n" and a CRLF, and it must come back unchanged after a restart.
        ' The restarted form is read through GetControlByTypeAndNumber, while Main still refers to
        ' the old form.
        Main.lstItem.SelectedIndex = 1
        Press(Main.lstItem, Keys.Enter)
        Assert.Equal("EDIT", Mode)
        Type(Field("txt", 1), "second edition")
        Type(Field("txt", 8), "see C:\notes\\n" & vbCrLf & "end")
        Tool("Save")
        Assert.Equal("SELECT", Mode)
        Assert.Equal("A1,B2,C3", ListItems())
        Assert.Equal(1, Main.lstItem.SelectedIndex)
        Dim f As frmMain2 = StartCollect(Def)
        f.lstItem.SelectedIndex = 1
        Assert.Equal("SECOND EDITION", f.GetControlByTypeAndNumber("txt", 1).Text)
        Assert.Equal("see C:\notes\\n" & vbCrLf & "end", f.GetControlByTypeAndNumber("txt", 8).Text)
    End Sub

    <Fact>
    Public Sub CancelAsksToSaveChangesOnlyWhenThereAreSome()
        ' The first Escape, made with no edits, leaves without a prompt. With edits, "Save
        ' changes?" appears: Cancel stays in EDIT, No discards the edit (the title returns to
        ' FIRST BOOK), and Yes writes it. The final Escape, in select mode, asks "Exit Collect?"
        ' and is answered No. The message list shows exactly three save prompts.
        Tool("Edit")
        Press(Main, Keys.Escape)
        Assert.Equal("SELECT", Mode)
        Tool("Edit")
        Type(Field("txt", 1), "changed")
        Answer(Click("Cancel"))
        Press(Main, Keys.Escape)
        Assert.Equal("EDIT", Mode)
        Answer(Click("No"))
        Tool("Cancel")
        Assert.Equal("SELECT", Mode)
        Assert.Equal("FIRST BOOK", Field("txt", 1).Text)
        Tool("Edit")
        Type(Field("txt", 1), "changed")
        Answer(Click("Yes"))
        Press(Main, Keys.Escape)
        Assert.Equal("SELECT", Mode)
        Assert.Contains("Title=CHANGED", DataLine("A1"))
        Answer(Click("No"))
        Press(Main, Keys.Escape)
        Assert.Equal("Save changes?,Save changes?,Save changes?,Exit Collect?", Join(Messages.ToArray(), ","))
    End Sub

    <Fact>
    Public Sub SaveRefusesAnEmptyRequiredFieldAndAnIdInUse()
        ' Insert on the list starts an add. The first save is refused for the empty ID. The second
        ' is refused because "b2" matches the existing B2 despite the case difference. Each
        ' refusal keeps ADD mode, and the data file still has three lines.
        Press(Main.lstItem, Keys.Insert)
        Type(Field("txt", 1), "new")
        Answer(Click("OK"))
        Press(Main, Keys.F10)
        Assert.Equal("ADD", Mode)
        Type(Field("txt", 0), "b2")
        Answer(Click("OK"))
        Press(Main, Keys.F10)
        Assert.Equal("ADD", Mode)
        Assert.Equal("ID is required.|ID ""b2"" is already in use.", Join(Messages.ToArray(), "|"))
        Assert.Equal(3, File.ReadAllLines(Data).Length)
    End Sub

    <Fact>
    Public Sub DeleteAsksThenRemovesTheItem()
        ' Answering No keeps the item. After Yes on the Delete key, B2 is gone from the list, the
        ' data file and the index file, and the selection moves on to C3.
        Main.lstItem.SelectedIndex = 1
        Answer(Click("No"))
        Tool("Delete")
        Assert.Equal("A1,B2,C3", ListItems())
        Answer(Click("Yes"))
        Press(Main.lstItem, Keys.Delete)
        Assert.Equal("A1,C3", ListItems())
        Assert.Equal("C3", Main.lstItem.SelectedItem)
        Assert.Equal("", DataLine("B2"))
        Assert.Equal("A1,C3", Join(File.ReadAllLines(Path.Combine(Folder, "sampleindex.txt")), ","))
    End Sub

    <Fact>
    Public Sub CopyStartsAnAddWithTheCurrentValuesAndNoId()
        ' Copy blanks only the ID. The saved line for A2 equals A1's line with just the ID
        ' replaced.
        Tool("Copy")
        Assert.Equal("ADD", Mode)
        Assert.Equal("", Field("txt", 0).Text)
        Assert.Equal("FIRST BOOK", Field("txt", 1).Text)
        Type(Field("txt", 0), "A2")
        Press(Main, Keys.F10)
        Assert.Equal("A1,B2,C3,A2", ListItems())
        Assert.Equal(Replace(DataLine("A1"), "ID=A1", "ID=A2"), DataLine("A2"))
    End Sub

    <Fact>
    Public Sub MovingSelectsAndShowsThatItem()
        ' Button index 8 is disabled on the last item and button index 7 on the first. Toolbar and
        ' menu moves are mixed to show they reach the same item.
        Tool("Last")
        Assert.Equal("C3", Field("txt", 0).Text)
        Assert.False(Main.ToolBar1.Buttons(8).Enabled)
        Main.mnuPreviousItem.PerformClick()
        Assert.Equal("B2", Field("txt", 0).Text)
        Main.mnuFirstItem.PerformClick()
        Assert.Equal("A1", Field("txt", 0).Text)
        Assert.False(Main.ToolBar1.Buttons(7).Enabled)
        Tool("Next")
        Main.mnuNextItem.PerformClick()
        Assert.Equal("C3", Field("txt", 0).Text)
        Tool("Previous")
        Main.mnuLastItem.PerformClick()
        Tool("First")
        Assert.Equal("A1", Field("txt", 0).Text)
        ' D4 is added to the index file directly. A Refresh during Edit keeps the old list and the
        ' current item, while a Refresh after Escape reloads the index and shows D4.
        File.AppendAllText(Path.Combine(Folder, "sampleindex.txt"), "D4" & vbLf)
        Tool("Last")
        Tool("Edit")
        Tool("Refresh")
        Assert.Equal("A1,B2,C3|C3", ListItems() & "|" & Field("txt", 0).Text)
        Press(Main, Keys.Escape)
        Tool("Refresh")
        Assert.Equal("A1,B2,C3,D4", ListItems())
    End Sub

    <Fact>
    Public Sub LeavingAFieldFormatsItsValueAndMarksTheChange()
        ' Status bar help appears only in Edit mode. It is taken per field, and the date field's
        ' text adds the F3 hint.
        Raise(Field("txt", 0), "OnEnter", EventArgs.Empty)
        Assert.Equal("", Main.StatusBarPanel2.Text)
        Tool("Edit")
        Raise(Field("txt", 0), "OnEnter", EventArgs.Empty)
        Assert.Equal("The item's own code ", Main.StatusBarPanel2.Text)
        Raise(Field("txt", 4), "OnEnter", EventArgs.Empty)
        Assert.Equal("Acquired (press F3 for calendar)", Main.StatusBarPanel2.Text)
        ' Retyping the same title marks no change. Quantity drops non-digits ("12abc" becomes
        ' "12"). Field 5 is shown as currency and field 4 as a short date, and an unreadable date
        ' is cleared.
        Type(Field("txt", 1), "FIRST BOOK")
        Assert.False(Main.ChangesMade)
        Type(Field("txt", 6), "12abc")
        Assert.Equal("12", Field("txt", 6).Text)
        Assert.True(Main.ChangesMade)
        Type(Field("txt", 5), "3")
        Assert.Equal(Format(3, "c"), Field("txt", 5).Text)
        Type(Field("txt", 4), "2021-03-04")
        Assert.Equal(Format(New Date(2021, 3, 4), "d"), Field("txt", 4).Text)
        Type(Field("txt", 4), "not a date")
        Assert.Equal("", Field("txt", 4).Text)
        Type(Field("txt", 1), "lower")
        Assert.Equal("LOWER", Field("txt", 1).Text)
        ' In Edit mode, clicking label 7 toggles check box 7 and leaves it unchecked.
        Raise(Field("lbl", 7), "OnClick", EventArgs.Empty)
        Assert.False(CType(Field("chk", 7), CheckBox).Checked)
    End Sub

    <Fact>
    Public Sub BoldOnEditAndFieldsInSelectModeFollowTheDefinitionFile()
        ' With the default definition, fields are disabled in select mode.
        Assert.False(Field("txt", 1).Enabled)
        Raise(Field("lbl", 7), "OnClick", EventArgs.Empty)
        Assert.True(CType(Field("chk", 7), CheckBox).Checked)
        ' The changed keys take effect only after restarting from the definition. Fields then stay
        ' enabled in select mode, turn bold only in Edit, and a label click there records no
        ' change.
        SaveIniValue(Def, "Collection", "BoldOnEdit", "True")
        SaveIniValue(Def, "Collection", "DisableFieldsInSelectMode", "False")
        Main = StartCollect(Def)
        Assert.True(Field("txt", 1).Enabled And Not Field("txt", 1).Font.Bold)
        Raise(Field("lbl", 7), "OnClick", EventArgs.Empty)
        Assert.False(Main.ChangesMade)
        Tool("Edit")
        Assert.True(Field("txt", 1).Font.Bold)
    End Sub
End Class

''' <summary>
''' Lookup lists, the calendar, notes and Setup items.
''' </summary>
Public Class LookupTests
    Inherits UiTest

    ''' <summary>
    ''' Builds a dialog answer that types the value into the add-value form and presses OK. It is
    ''' used wherever a step opens that form.
    ''' </summary>
    Private Shared Function AddValue(ByVal asValue As String) As Action(Of Form)
        Return Sub(f)
                   CType(f, frmItemMaint).txtItem.Text = asValue
                   ClickButton(f, "OK")
               End Sub
    End Function

    ''' <summary>
    ''' Joins a lookup file's lines with commas so that a whole list can be compared in one assert.
    ''' </summary>
    Private Function ListFile(ByVal asName As String) As String
        Return Join(File.ReadAllLines(Path.Combine(Folder, asName & ".txt")), ",")
    End Function

    <Fact>
    Public Sub InsAddsAValueToASingleLookupAndSelectsIt()
        ' In Edit mode, Insert on combo 2 appends the new value to the end of the category file,
        ' selects it and marks a change.
        Assert.Equal("Books,Coins,Stamps,Toys", ListFile("Category"))
        Tool("Edit")
        Answer(AddValue("Maps"))
        Press(Field("cbo", 2), Keys.Insert)
        Assert.Equal("Maps", Field("cbo", 2).Text)
        Assert.Equal("Books,Coins,Stamps,Toys,Maps", ListFile("Category"))
        Assert.True(Main.ChangesMade)
    End Sub

    <Fact>
    Public Sub AnEmptyOrDuplicateLookupValueIsRefused()
        Tool("Edit")
        ' OK with an empty value raises "Enter a value.", which the first Click("OK") answers.
        ' "books" is then refused as a duplicate of "Books" regardless of case, and the second
        ' Click("OK") answers that message. Cancel closes the form, leaving both the file and the
        ' combo unchanged.
        Answer(Sub(f)
                   ClickButton(f, "OK")
                   CType(f, frmItemMaint).txtItem.Text = "books"
                   ClickButton(f, "OK")
                   ClickButton(f, "Cancel")
               End Sub, Click("OK"), Click("OK"))
        Raise(Field("btnAddItem", 2), "OnClick", EventArgs.Empty)
        Assert.Equal("Enter a value.|""books"" is already in the list.", Join(Messages.ToArray(), "|"))
        Assert.Equal("Books,Coins,Stamps,Toys", ListFile("Category"))
        Assert.Equal("Books", Field("cbo", 2).Text)
    End Sub

    <Fact>
    Public Sub F3PicksASingleLookupValueFromItsList()
        Tool("Edit")
        ' F3 opens the single-choice list, and Select writes the chosen value. Closing the list
        ' instead leaves the value as it was.
        Answer(Sub(f)
                   CType(f, frmSelectLookup).lstItem.SelectedItem = "Toys"
                   ClickButton(f, "Select")
               End Sub)
        Press(Field("cbo", 2), Keys.F3)
        Assert.Equal("Toys", Field("cbo", 2).Text)
        Answer(Click("Close"))
        Press(Field("cbo", 2), Keys.F3)
        Assert.Equal("Toys", Field("cbo", 2).Text)
    End Sub

    <Fact>
    Public Sub AMultipleLookupWritesTheTickedValues()
        Dim lsTicked As String = ""
        Tool("Edit")
        ' lsTicked is read inside the dialog before any change, so it shows the item's existing
        ' colors. The Add button opens the add-value form, which the second answer fills with
        ' "Yellow". Select none, then select all, then unticking Red leaves Blue, Green and
        ' Yellow. These are written to field 3 joined by ", ", and the colors file becomes sorted.
        Answer(Sub(f)
                   Dim m As frmMultiSelectLookup = CType(f, frmMultiSelectLookup)
                   lsTicked = Join(New ArrayList(m.chklstItem.CheckedItems).ToArray(), ",")
                   ClickButton(f, "Add")
                   Raise(m.lnkSelectNone, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
                   Raise(m.lnkSelectAll, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
                   m.chklstItem.SetItemChecked(m.chklstItem.Items.IndexOf("Red"), False)
                   ClickButton(f, "Select")
               End Sub, AddValue("Yellow"))
        Press(Field("txt", 3), Keys.F3)
        Assert.Equal("Blue,Red", lsTicked)
        Assert.Equal("Blue, Green, Yellow", Field("txt", 3).Text)
        Assert.Equal("Blue,Green,Red,Yellow", ListFile("Colors"))
        Assert.True(Main.ChangesMade)
        ' With the colors file deleted, an immediate Select leaves the field as it is. The file is
        ' written again holding just those three values.
        File.Delete(Path.Combine(Folder, "Colors.txt"))
        Answer(Click("Select"))
        Press(Field("txt", 3), Keys.F3)
        Assert.Equal("Blue, Green, Yellow", Field("txt", 3).Text)
        Assert.Equal("Blue,Green,Yellow", ListFile("Colors"))
    End Sub

    <Fact>
    Public Sub TheCalendarPutsThePickedDayIntoTheBox()
        Dim lsCaption As String = ""
        Dim ldStart As Date
        Tool("Edit")
        ' The calendar caption is the field label followed by "Date". The expected start date is
        ' parsed with CDate, so that comparison depends on the current culture.
        Answer(Sub(f)
                   lsCaption = f.Text
                   ldStart = CType(f, frmCalendar).MonthCalendar1.SelectionStart
                   CType(f, frmCalendar).MonthCalendar1.SetDate(New Date(2022, 5, 6))
                   ClickButton(f, "OK")
               End Sub)
        Raise(Field("btnLookupDate", 4), "OnClick", EventArgs.Empty)
        Assert.Equal("Acquired Date", lsCaption)
        Assert.Equal(CDate("1/2/2020"), ldStart)
        Assert.Equal(Format(New Date(2022, 5, 6), "d"), Field("txt", 4).Text)
        Answer(Click("Cancel"))
        Press(Field("txt", 4), Keys.F3)
        Assert.Equal(Format(New Date(2022, 5, 6), "d"), Field("txt", 4).Text)
        ' "1/1/202" is accepted as year 202, and a cancelled calendar keeps it, shown as a short
        ' date.
        Type(Field("txt", 4), "1/1/202")
        Answer(Click("Cancel"))
        Press(Field("txt", 4), Keys.F3)
        Assert.Equal(Format(New Date(202, 1, 1), "d"), Field("txt", 4).Text)
    End Sub

    <Fact>
    Public Sub NotesOkWritesTheTextBackAndCancelDoesNot()
        Dim lsNote As String = ""
        Tool("Edit")
        ' The notes form receives the field's full multi-line text. OK writes the edited text
        ' back, while Cancel, opened here through the expand button, discards it.
        Answer(Sub(f)
                   lsNote = CType(f, frmNotes).TextBox1.Text
                   CType(f, frmNotes).TextBox1.Text = "new note"
                   ClickButton(f, "OK")
               End Sub)
        Press(Field("txt", 8), Keys.F3)
        Assert.Equal("line one" & vbCrLf & "line two", lsNote)
        Assert.Equal("new note", Field("txt", 8).Text)
        Answer(Sub(f)
                   CType(f, frmNotes).TextBox1.Text = "dropped"
                   ClickButton(f, "Cancel")
               End Sub)
        Raise(Field("btnExpand", 8), "OnClick", EventArgs.Empty)
        Assert.Equal("new note", Field("txt", 8).Text)
    End Sub

    <Fact>
    Public Sub SetupItemsAddsAndDeletesLookupValues()
        Dim lsFields As String = ""
        ' The field list reads "Category,Color". The value added through the second answer and the
        ' deletion of Toys leave the file sorted. Combo 2 is reloaded with "(none)" first and
        ' keeps its current value, Books.
        Answer(Sub(f)
                   Dim s As frmSetupItems = CType(f, frmSetupItems)
                   lsFields = Join(New ArrayList(s.cboField.Items).ToArray(), ",")
                   ClickButton(f, "Add")
                   s.lstItems.SelectedItem = "Toys"
                   ClickButton(f, "Delete")
                   ClickButton(f, "Close")
               End Sub, AddValue("Maps"))
        Main.mnuSetupItems.PerformClick()
        Assert.Equal("Category,Color", lsFields)
        Assert.Equal("Books,Coins,Maps,Stamps", ListFile("Category"))
        Assert.Equal("(none),Books,Coins,Maps,Stamps", Join(New ArrayList(CType(Field("cbo", 2), ComboBox).Items).ToArray(), ","))
        Assert.Equal("Books", Field("cbo", 2).Text)
    End Sub
End Class

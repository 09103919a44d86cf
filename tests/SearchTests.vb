''' <summary>
''' Find anything, Find..., no match, Clear search and Rebuild index.
''' </summary>
Public Class SearchTests
    Inherits UiTest

    ''' <summary>
    ''' Builds an answer for the Find dialog: picks a field by its index in the field list, types
    ''' the value and clicks Find.
    ''' </summary>
    Private Shared Function Find(ByVal aiField As Integer, ByVal asValue As String) As Action(Of Form)
        Return Sub(f)
                   CType(f, frmFind).cboField.SelectedIndex = aiField
                   CType(f, frmFind).txtValue.Text = asValue
                   ClickButton(f, "Find")
               End Sub
    End Function

    <Fact>
    Public Sub FindAnythingListsItemsWithTheValueInAnySearchableField()
        ' The search ignores case: "COIN" matches B2's "Coins" and "old coin".
        Answer(Reply("COIN"))
        Main.mnuFindAnything.PerformClick()
        Assert.Equal("B2", ListItems())
        Assert.Equal("Items: 1", Main.StatusBarPanel1.Text)
        ' "i" occurs in FIRST, in Coins and in THIRD, so all three items match.
        Answer(Reply("i"))
        Main.mnuFindAnything.PerformClick()
        Assert.Equal("A1,B2,C3", ListItems())
    End Sub

    <Fact>
    Public Sub FindLooksInTheChosenFieldOnly()
        Dim lsFields As String = ""
        Answer(Sub(f)
                   lsFields = Join(New ArrayList(CType(f, frmFind).cboField.Items).ToArray(), ",")
                   ' Field 1 is Title, and only THIRD contains "thi".
                   Find(1, "thi")(f)
               End Sub)
        Main.mnuFindDialog.PerformClick()
        ' The field list offers five of the ten fields, ID, Title, Category, Color and Notes, with
        ' no date, price, quantity, tick box or picture.
        Assert.Equal("ID,Title,Category,Color,Notes", lsFields)
        Assert.Equal("C3", ListItems())
        ' Field 3 is Color, and only A1's "Blue, Red" contains "red".
        Answer(Find(3, "red"))
        Main.mnuFindDialog.PerformClick()
        Assert.Equal("A1", ListItems())
        ' After a search the first match is loaded into the fields.
        Assert.Equal("A1", Field("txt", 0).Text)
    End Sub

    <Fact>
    Public Sub AnEmptyFindValueIsRefused()
        Answer(Sub(f)
                   ' A value of only a space counts as empty; the message is answered by OK, and
                   ' Close then ends the dialog.
                   Find(1, " ")(f)
                   ClickButton(f, "Close")
               End Sub, Click("OK"))
        Main.mnuFindDialog.PerformClick()
        Assert.Equal("Pick a field and enter a value to find.", Messages(0))
        Assert.Equal("A1,B2,C3", ListItems())
    End Sub

    <Fact>
    Public Sub NoMatchSaysSoAndListsEveryItem()
        ' The search value matches nothing; after the message, the list still shows every item.
        Answer(Reply("nothing like it"), Click("OK"))
        Main.mnuFindAnything.PerformClick()
        Assert.Equal("No Items matched your search.", Messages(0))
        Assert.Equal("A1,B2,C3", ListItems())
    End Sub

    <Fact>
    Public Sub ClearSearchListsEveryItemAgain()
        Answer(Find(0, "a1"))
        Main.mnuFindDialog.PerformClick()
        Assert.Equal("A1", ListItems())
        Main.mnuClearSearch.PerformClick()
        Assert.Equal("A1,B2,C3", ListItems())
    End Sub

    <Fact>
    Public Sub RebuildIndexWritesTheIndexFromTheDataFile()
        Dim lsIndex As String = Path.Combine(Folder, "sampleindex.txt")
        ' The index is overwritten with an ID that is not in the data, so only a rebuild can bring
        ' back A1, B2 and C3.
        File.WriteAllText(lsIndex, "X9" & vbLf)
        Answer(Reply("coin"))
        ' The search narrows the list to B2 first, so the rebuild must also clear the search.
        Main.mnuFindAnything.PerformClick()
        Main.mnuRebuildIndex.PerformClick()
        Assert.Equal("A1,B2,C3", Join(File.ReadAllLines(lsIndex), ","))
        Assert.Equal("A1,B2,C3", ListItems())
    End Sub
End Class

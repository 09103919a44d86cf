''' <summary>
''' Start, browse, redraw and the window's settings.
''' </summary>
Public Class MainWindowTests
    Inherits UiTest

    <Fact>
    Public Sub StartShowsTheCollectionAndItsFirstItem()
        ' The base constructor has already started the window on the sample collection, so these
        ' checks read its state on the first item; field numbers follow the definition's order, ID
        ' 0 through Picture 9.
        Assert.Equal("Collect (Sample)", Main.Text)
        Assert.Equal("A1,B2,C3", ListItems())
        Assert.Equal(0, Main.lstItem.SelectedIndex)
        Assert.Equal("Items: 3", Main.StatusBarPanel1.Text)
        Assert.Equal("SELECT", Mode)
        Assert.Equal("A1", Field("txt", 0).Text)
        Assert.Equal("FIRST BOOK", Field("txt", 1).Text)
        Assert.Equal("Books", Field("cbo", 2).Text)
        ' The category list holds five entries with "(none)" first, so there is an empty choice
        ' ahead of the values.
        Assert.Equal("(none)", CType(Field("cbo", 2), ComboBox).Items(0))
        Assert.Equal(5, CType(Field("cbo", 2), ComboBox).Items.Count)
        Assert.Equal("Blue, Red", Field("txt", 3).Text)
        Assert.True(CType(Field("chk", 7), CheckBox).Checked)
        ' The "\n" stored in the data line comes back in the notes box as a real line break.
        Assert.Equal("line one" & vbCrLf & "line two", Field("txt", 8).Text)
        ' In SELECT mode the ID box is shown but cannot be edited.
        Assert.True(Field("lbl", 0).Visible And Field("txt", 0).Visible And Not Field("txt", 0).Enabled)
        Assert.True(Main.ToolBar1.Buttons(0).Enabled And Main.ToolBar1.Buttons(8).Enabled)
        Assert.False(Main.ToolBar1.Buttons(7).Enabled Or Main.ToolBar1.Buttons(11).Enabled)
        ' Category.txt becomes a folder, so the lookup file cannot be read; the OK answer
        ' dismisses the message box expected from the restart below.
        File.Delete(Path.Combine(Folder, "Category.txt"))
        Directory.CreateDirectory(Path.Combine(Folder, "Category.txt", "Category.default"))
        Answer(Click("OK"))
        Main = StartCollect(Def)
        ' Even with the lookup file unreadable, the category list still comes up with five
        ' entries.
        Assert.Equal(5, CType(Field("cbo", 2), ComboBox).Items.Count)
        Assert.Equal("Picture", Field("lbl", 9).Text)
    End Sub

    <Fact>
    Public Sub StartWithoutACommandLineOpensTheCollectionOpenedLast()
        ' A bare file name is resolved against the working directory, which is put back at once
        ' because Dispose deletes this folder.
        Directory.SetCurrentDirectory(Folder)
        Main = StartCollect("Sample.def")
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
        Assert.Equal("A1,B2,C3", ListItems())
        ' LastDatabase holds a collection name, which GetDatabaseDefinition turns back into the
        ' full path of Sample.def.
        Assert.Equal(Def, GetDatabaseDefinition(GetSettingFromFile(REGAPP, "Settings", "LastDatabase", "")).Path)
    End Sub

    <Fact>
    Public Sub ClickingAnotherIdShowsThatItem()
        ' Setting the index alone loads the item; B2 has no colors or Signed value, so those
        ' fields come up empty and unticked.
        Main.lstItem.SelectedIndex = 1
        Assert.Equal("B2", Field("txt", 0).Text)
        Assert.Equal("SECOND", Field("txt", 1).Text)
        Assert.Equal("Coins", Field("cbo", 2).Text)
        Assert.Equal("", Field("txt", 3).Text)
        Assert.False(CType(Field("chk", 7), CheckBox).Checked)
        Assert.True(Main.ToolBar1.Buttons(7).Enabled)
    End Sub

    <Fact>
    Public Sub F5RealignsThePage()
        Dim loPlace As Point = Field("txt", 1).Location
        ' Moving the title box to the corner gives F5 something to put back.
        Field("txt", 1).Location = New Point(0, 0)
        Press(Main, Keys.F5)
        Assert.Equal(loPlace, Field("txt", 1).Location)
        Assert.True(Field("txt", 1).Top > Field("txt", 0).Top)
        Assert.True(Field("txt", 8).Left > Field("txt", 1).Right)
    End Sub

    <Fact>
    Public Sub WindowSizeAndStateComeFromTheSettingsFile()
        SaveSettingToFile(REGAPP, "Settings", "frmMain2.windowstate", "normal")
        SaveSettingToFile(REGAPP, "Settings", "frmMain2.width", "640")
        SaveSettingToFile(REGAPP, "Settings", "frmMain2.height", "480")
        ' A second window is started after the settings are written; Dispose closes it along with
        ' Main.
        Dim f As frmMain2 = StartCollect(Def)
        Assert.Equal(FormWindowState.Normal, f.WindowState)
        Assert.Equal(New Size(640, 480), f.Size)
    End Sub

    <Fact>
    Public Sub AMissingIndexIsRebuiltOnStart()
        ' Checked right after the start in the base constructor: the index lists the three IDs one
        ' per line, in data file order.
        Assert.Equal("A1,B2,C3", Join(File.ReadAllLines(Path.Combine(Folder, "sampleindex.txt")), ","))
    End Sub
End Class

''' <summary>
''' Attaching, saving, zooming and resetting a picture.
''' </summary>
Public Class ImageTests
    Inherits UiTest

    ''' <summary>
    ''' Returns the picture box of field 9. The add, zoom and reset buttons and the text box used in
    ''' these tests all share that number.
    ''' </summary>
    Private Function Picture() As PictureBox
        Return CType(Field("pic", 9), PictureBox)
    End Function

    ''' <summary>
    ''' Edits A1 and attaches a new 150 by 120 PNG to it.
    ''' </summary>
    Private Sub Attach()
        ' A fresh PNG is written into the test folder on every call. Edit mode is entered before
        ' the add button is clicked, because in select mode that button is hidden, as the
        ' cancelled-dialog test checks.
        Dim lsPng As String = Path.Combine(Folder, "photo.png")
        WritePng(lsPng)
        Tool("Edit")
        Answer(OpenFile(lsPng))
        Raise(Field("btnAddPic", 9), "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub AnAttachedPictureShowsAndIsSavedUnderTheItemsName()
        Attach()
        ' Before a save, the attached image sits under a temporary name in the images folder. The
        ' picture box stays 100 by 100 while its image keeps its own 150 by 120 size.
        Assert.True(File.Exists(Path.Combine(Folder, "images", "1tempimage.tmp")))
        Assert.Equal(New Size(150, 120), Picture().Image.Size)
        Assert.Equal(New Size(100, 100), Picture().Size)
        ' Saving renames the temporary file to the item ID plus "_Picture" with the original
        ' extension, and the first data line records that name.
        Press(Main, Keys.F10)
        Assert.True(File.Exists(Path.Combine(Folder, "images", "A1_Picture.png")))
        Assert.False(File.Exists(Path.Combine(Folder, "images", "1tempimage.tmp")))
        Assert.EndsWith("Picture=A1_Picture.png", File.ReadAllLines(Data)(0))
        ' Restarting from the same definition checks that the stored name leads back to the
        ' full-size image.
        Main = StartCollect(Def)
        Assert.Equal(New Size(150, 120), Picture().Image.Size)
    End Sub

    <Fact>
    Public Sub ZoomShowsThePictureAtItsOwnSizeAndBack()
        Attach()
        ' Zoom toggles the box: the first click sizes it to the image, and the second returns it
        ' to 100 by 100.
        Raise(Field("btnZoom", 9), "OnClick", EventArgs.Empty)
        Assert.Equal(New Size(150, 120), Picture().Size)
        Raise(Field("btnZoom", 9), "OnClick", EventArgs.Empty)
        Assert.Equal(New Size(100, 100), Picture().Size)
    End Sub

    <Fact>
    Public Sub ResetClearsThePictureAndTheSavedValue()
        Attach()
        Press(Main, Keys.F10)
        Tool("Edit")
        Raise(Field("btnReset", 9), "OnClick", EventArgs.Empty)
        ' Reset shows the first image of the main form's 100-by-100 list. The test tells that
        ' image from the attached one by comparing their centre pixels at (50, 50).
        Assert.Equal(CType(Main.imgList100by100.Images(0), Bitmap).GetPixel(50, 50), CType(Picture().Image, Bitmap).GetPixel(50, 50))
        Press(Main, Keys.F10)
        Assert.EndsWith("Picture=", File.ReadAllLines(Data)(0))
    End Sub

    <Fact>
    Public Sub ACancelledDialogOrSelectModeChangesNothing()
        ' In select mode, double-clicking the picture opens nothing. In Edit mode, a cancelled
        ' dialog leaves text field 9 empty and marks no change.
        Raise(Picture(), "OnDoubleClick", EventArgs.Empty)
        Assert.False(Field("btnAddPic", 9).Visible)
        Tool("Edit")
        Assert.True(Field("btnAddPic", 9).Visible)
        Answer(Click("Cancel"))
        Raise(Picture(), "OnDoubleClick", EventArgs.Empty)
        Assert.Equal("", Field("txt", 9).Text)
        Assert.False(Main.ChangesMade)
    End Sub
End Class

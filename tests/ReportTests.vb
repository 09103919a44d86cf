Imports System.Drawing.Printing

''' <summary>
''' The reports, printing this item, choosing the printer and setting reports up.
''' </summary>
Public Class ReportTests
    Inherits UiTest

    ''' <summary>
    ''' Joining with "|" lets a whole report be compared as one string: first the title, then the
    ''' tab-separated headings, then one row per item.
    ''' </summary>
    Private Function Lines() As String
        Return Join(Main.ReportLines.ToArray(), "|")
    End Function

    ''' <summary>
    ''' Runs a menu item or toolbar button that previews a report and closes the preview.
    ''' </summary>
    Private Sub Preview(ByVal aoRun As Action)
        ' The preview window is modal, so its answer must be queued before the click; the timer
        ' closes it while PerformClick is waiting, and the click then returns.
        Answer(Sub(f) f.Close())
        aoRun()
    End Sub

    <Fact>
    Public Sub AReportListsItsColumnsSortedByItsSortField()
        ' The data is written in the order C3, A1, B2, so rows coming out as A1, B2, C3 show a
        ' sort on Title rather than file order.
        File.WriteAllLines(Data, New String() {Split(Items, vbLf)(2), Split(Items, vbLf)(0), Split(Items, vbLf)(1)})
        Assert.True(Main.mnuReports002.Visible)
        ' Only two reports are set up, so the third menu entry stays hidden.
        Assert.False(Main.mnuReports003.Visible)
        Assert.Equal("Items by title", Main.mnuReports001.Text)
        Preview(AddressOf Main.mnuReports001.PerformClick)
        ' Missing values leave empty cells; C3 has no price, so its row ends in a tab.
        Assert.Equal("Items by title|ID" & vbTab & "Title" & vbTab & "Category" & vbTab & "Price|A1" & vbTab & "FIRST BOOK" & vbTab & "Books" & vbTab & "$1.50|" & _
            "B2" & vbTab & "SECOND" & vbTab & "Coins" & vbTab & "|C3" & vbTab & "THIRD" & vbTab & "Stamps" & vbTab, Lines())
        ' D4 and E5 have only a price and a date, so the other cells stay empty and both rows sort
        ' after the three sample items.
        File.AppendAllText(Data, "ID=D4" & vbTab & "Price=$20.00" & vbTab & "Acquired=12/01/2020" & vbLf & "ID=E5" & vbTab & "Price=$5.00" & vbTab & "Acquired=2/1/2020" & vbLf)
        ' Both sorts must end A1 ($1.50), E5 ($5.00), D4 ($20.00): prices are compared as numbers,
        ' though "$20.00" sorts before "$5.00" as text; dates are compared as dates, though D4's
        ' date string sorts before E5's as text.
        For Each lsSortBy As String In New String() {"Price", "Acquired"}
            SaveIniValue(Def, "Report1", "SortBy", lsSortBy)
            Preview(AddressOf Main.mnuReports001.PerformClick)
            Assert.EndsWith("|A1" & vbTab & "FIRST BOOK" & vbTab & "Books" & vbTab & "$1.50|E5" & vbTab & vbTab & vbTab & "$5.00|D4" & vbTab & vbTab & vbTab & "$20.00", Lines())
        Next
    End Sub

    <Fact>
    Public Sub ManyItemsRunOntoFurtherPages()
        Dim loItems As New ArrayList
        ' 150 items carrying only an ID and a title are enough to fill several pages.
        For i As Integer = 1 To 150
            loItems.Add("ID=N" & CStr(i) & vbTab & "Title=T" & CStr(i))
        Next
        File.WriteAllLines(Data, CType(loItems.ToArray(GetType(String)), String()))
        ' With no sort field, report 2 keeps the file order, so N1 is the first row.
        SaveIniValue(Def, "Report2", "SortBy", "")
        Preview(AddressOf Main.mnuReports002.PerformClick)
        Dim loPreview As New PreviewPrintController
        ' Printing again through a PreviewPrintController draws the pages in memory, so the page
        ' count can be read.
        Main.PrintPreviewDialog1.Document.PrintController = loPreview
        Main.PrintPreviewDialog1.Document.Print()
        ' 152 lines are the title, the heading line and the 150 rows.
        Assert.Equal(152, Main.ReportLines.Count)
        For i As Integer = 2 To 151
            ' Each row starts with an empty cell, because these items have no value in the
            ' report's first column.
            Assert.Equal(vbTab & "N" & CStr(i - 1) & vbTab & "T" & CStr(i - 1), Main.ReportLines(i))
        Next
        Assert.True(loPreview.GetPreviewPageInfo().Length > 2)
    End Sub

    <Fact>
    Public Sub TheDetailedReportShowsEveryFieldOfTheItemsOfTheSearch()
        Preview(AddressOf Main.mnuDetailedReport.PerformClick)
        ' Each item gets one "Name: value" line per field and a blank line after it; the line
        ' break in the notes comes out as a space.
        Assert.StartsWith("Detailed report|ID: A1|Title: FIRST BOOK|Category: Books|Color: Blue, Red|Acquired: 1/2/2020|Price: $1.50|Quantity: 3|Signed: True|Notes: line one line two|Picture: ||ID: B2|", Lines())
        ' Sets the current search directly: the value "coin" in any field, so only B2 matches, and
        ' the detailed report covers only the search results.
        FindDataname = "*"
        FindDatavalue = "coin"
        Preview(AddressOf Main.mnuDetailedReport.PerformClick)
        Assert.Equal("Detailed report|ID: B2|Title: SECOND|Category: Coins|Color: |Acquired: |Price: |Quantity: |Signed: |Notes: old coin|Picture: |", Lines())
    End Sub

    <Fact>
    Public Sub PrintPrintsTheSelectedItemOnTheChosenPrinter()
        Dim lsPrinter As String = ""
        ' A PDF printer writes its output into one of these folders, so a file count taken
        ' beforehand shows when the new PDF arrives.
        Dim lsPdfs() As String = {Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"), "/var/spool/cups-pdf/ANONYMOUS"}
        Dim liBefore As Integer = CountFiles(lsPdfs)
        Answer(Sub(f)
                   ' The printer dialog's combo box holds the chosen printer, which is recorded
                   ' before OK is clicked.
                   For Each c As Control In f.Controls(0).Controls
                       If TypeOf c Is ComboBox Then lsPrinter = c.Text
                   Next
                   ClickButton(f, "OK")
               End Sub)
        Main.mnuSelectPrinter.PerformClick()
        Main.lstItem.SelectedIndex = 2
        ' The Print button prints the selected item (C3) in the detailed report's layout.
        Tool("Print")
        Assert.Equal("PDF", lsPrinter)
        Assert.Equal("Detailed report|ID: C3|Title: THIRD|Category: Stamps|Color: |Acquired: |Price: |Quantity: |Signed: |Notes: |Picture: |", Lines())
        ' Waits up to 100 × 200 ms, 20 seconds, for the printer to write the file.
        For i As Integer = 1 To 100
            If NewestPdf(lsPdfs, liBefore) <> "" Then Exit For
            Threading.Thread.Sleep(200)
        Next
        ' The "-" argument makes pdftotext write the text to standard output, where the test reads
        ' it.
        Dim loText As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & NewestPdf(lsPdfs, liBefore) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.Contains("Title: THIRD", loText.StandardOutput.ReadToEnd())
    End Sub

    ''' <summary>
    ''' The newest PDF file in the folders, once there are more than aiBefore of them.
    ''' </summary>
    Private Shared Function NewestPdf(ByVal asFolders() As String, ByVal aiBefore As Integer) As String
        ' Returns "" until the folders hold more files than before; a missing folder counts as
        ' none, so this also covers the case where no PDF folder exists.
        If CountFiles(asFolders) <= aiBefore Then Return ""
        ' Takes the file with the latest write time across every existing folder.
        Return asFolders.Where(AddressOf Directory.Exists).SelectMany(AddressOf Directory.GetFiles).OrderBy(AddressOf File.GetLastWriteTime).Last()
    End Function

    Private Shared Function CountFiles(ByVal asFolders() As String) As Integer
        Dim liCount As Integer = 0
        For Each lsFolder As String In asFolders
            If Directory.Exists(lsFolder) Then liCount = liCount + Directory.GetFiles(lsFolder).Length
        Next
        Return liCount
    End Function

    <Fact>
    Public Sub SetupReportsWritesTheReportAndShowsItsMenu()
        Dim lsLoaded As String = ""
        ' The three answers go to the first setup dialog, to the message box its failed Save
        ' opens, and to the setup dialog opened by the second click.
        Answer(Sub(f)
                   Dim s As frmSetupDialog = CType(f, frmSetupDialog)
                   ' Records report 1 as loaded: its title, ticked fields and sort field.
                   lsLoaded = s.txtTitle.Text & "|" & Join(New ArrayList(s.chklstFields.CheckedItems).ToArray(), ",") & "|" & s.cboSortBy.Text
                   s.cboReport.SelectedIndex = 2
                   s.txtTitle.Text = "By price"
                   ' Saving report 3 with a title but no ticked field is refused with a message,
                   ' and the dialog stays open for the second Save.
                   ClickButton(f, "Save")
                   ' Ticking Price before ID still saves as "ID,Price", in list order; index 5 in
                   ' the sort list is Price as well.
                   s.chklstFields.SetItemChecked(5, True)
                   s.chklstFields.SetItemChecked(0, True)
                   s.cboSortBy.SelectedIndex = 5
                   ClickButton(f, "Save")
               End Sub, Click("OK"), Sub(f)
                                          CType(f, frmSetupDialog).cboReport.SelectedIndex = 1
                                          CType(f, frmSetupDialog).chklstFields.SetItemChecked(5, True)
                                          ClickButton(f, "Save")
                                      End Sub)
        Main.mnuSetupReportDialog.PerformClick()
        Main.mnuSetupReportDialog.PerformClick()
        ' Report 2 keeps its saved field order, and the newly ticked Price is added at the end.
        Assert.Equal("Category,ID,Title,Price", GetIniValue(Def, "Report2", "Fields", ""))
        Assert.Equal("Items by title|ID,Title,Category,Price|Title", lsLoaded)
        Assert.Equal("Enter a title and tick at least one field.", Messages(0))
        Assert.Equal("ID,Price", GetIniValue(Def, "Report3", "Fields", ""))
        Assert.Equal("Price", GetIniValue(Def, "Report3", "SortBy", ""))
        ' Saving a new report shows its menu entry at once, with the saved title as its text.
        Assert.True(Main.mnuReports003.Visible)
        Assert.Equal("By price", Main.mnuReports003.Text)
    End Sub
End Class

Partial Class frmMain2
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private dr As DataRecord
    Private PageLoading As Integer = -1
    Private CurrentFieldNumber As Integer = 0
    Private MaxPage As Integer = 0
    Private mode As String
    Private LastName As String
    Private NewName As String
    Private LastIndex As Integer
    Private ShowCurrentPageCount As Integer

    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpenDb As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFirstItem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPreviousItem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNextItem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLastItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectPrinter As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFind As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFindAnything As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFindDialog As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearSearch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDetailedReport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports001 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports002 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports003 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports004 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports005 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports006 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports007 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports008 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports009 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports010 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports011 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports012 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports013 As System.Windows.Forms.MenuItem
    Friend WithEvents imgList100by100 As System.Windows.Forms.ImageList
    Friend WithEvents mnuSepUpgrade As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports014 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports015 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUpgrade As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuReports016 As System.Windows.Forms.MenuItem
    Friend WithEvents tbarCancelTop As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuReports017 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports018 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports019 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports020 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetupReportDialog As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBackup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRestore As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRebuildIndex As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDefFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStartOver As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebug As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateRandomData As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpContents As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents timerDebug As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents lstItem As System.Windows.Forms.ListBox
    Friend WithEvents tbarAdd As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbarDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbarCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbarPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbarFirst As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbarPrev As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbarNext As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbarLast As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlListBox As System.Windows.Forms.Panel
    Friend WithEvents pnlWork As System.Windows.Forms.Panel
    Friend WithEvents tbarSaveTop As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlGlobal As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbarRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents tbarEdit As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents imgList24by24 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetPassword As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetupItems As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuOpenDb = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuFirstItem = New System.Windows.Forms.MenuItem
        Me.mnuPreviousItem = New System.Windows.Forms.MenuItem
        Me.mnuNextItem = New System.Windows.Forms.MenuItem
        Me.mnuLastItem = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuSelectPrinter = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuFind = New System.Windows.Forms.MenuItem
        Me.mnuFindAnything = New System.Windows.Forms.MenuItem
        Me.mnuFindDialog = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuClearSearch = New System.Windows.Forms.MenuItem
        Me.mnuReports = New System.Windows.Forms.MenuItem
        Me.mnuDetailedReport = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuReports001 = New System.Windows.Forms.MenuItem
        Me.mnuReports002 = New System.Windows.Forms.MenuItem
        Me.mnuReports003 = New System.Windows.Forms.MenuItem
        Me.mnuReports004 = New System.Windows.Forms.MenuItem
        Me.mnuReports005 = New System.Windows.Forms.MenuItem
        Me.mnuReports006 = New System.Windows.Forms.MenuItem
        Me.mnuReports007 = New System.Windows.Forms.MenuItem
        Me.mnuReports008 = New System.Windows.Forms.MenuItem
        Me.mnuReports009 = New System.Windows.Forms.MenuItem
        Me.mnuReports010 = New System.Windows.Forms.MenuItem
        Me.mnuReports011 = New System.Windows.Forms.MenuItem
        Me.mnuReports012 = New System.Windows.Forms.MenuItem
        Me.mnuReports013 = New System.Windows.Forms.MenuItem
        Me.mnuReports014 = New System.Windows.Forms.MenuItem
        Me.mnuReports015 = New System.Windows.Forms.MenuItem
        Me.mnuReports016 = New System.Windows.Forms.MenuItem
        Me.mnuReports017 = New System.Windows.Forms.MenuItem
        Me.mnuReports018 = New System.Windows.Forms.MenuItem
        Me.mnuReports019 = New System.Windows.Forms.MenuItem
        Me.mnuReports020 = New System.Windows.Forms.MenuItem
        Me.mnuSetup = New System.Windows.Forms.MenuItem
        Me.mnuSetupReportDialog = New System.Windows.Forms.MenuItem
        Me.mnuSepUpgrade = New System.Windows.Forms.MenuItem
        Me.mnuUpgrade = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuBackup = New System.Windows.Forms.MenuItem
        Me.mnuRestore = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuRebuildIndex = New System.Windows.Forms.MenuItem
        Me.mnuEditDefFile = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuStartOver = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.mnuSetPassword = New System.Windows.Forms.MenuItem
        Me.mnuSetupItems = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpContents = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuDebug = New System.Windows.Forms.MenuItem
        Me.mnuCreateRandomData = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbarAdd = New System.Windows.Forms.ToolBarButton
        Me.tbarEdit = New System.Windows.Forms.ToolBarButton
        Me.tbarDelete = New System.Windows.Forms.ToolBarButton
        Me.tbarCopy = New System.Windows.Forms.ToolBarButton
        Me.tbarPrint = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbarFirst = New System.Windows.Forms.ToolBarButton
        Me.tbarPrev = New System.Windows.Forms.ToolBarButton
        Me.tbarNext = New System.Windows.Forms.ToolBarButton
        Me.tbarLast = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.tbarSaveTop = New System.Windows.Forms.ToolBarButton
        Me.tbarCancelTop = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.tbarRefresh = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.imgList100by100 = New System.Windows.Forms.ImageList(Me.components)
        Me.imgList24by24 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.timerDebug = New System.Windows.Forms.Timer(Me.components)
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.pnlGlobal = New System.Windows.Forms.Panel
        Me.pnlListBox = New System.Windows.Forms.Panel
        Me.lstItem = New System.Windows.Forms.ListBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlWork = New System.Windows.Forms.Panel
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuFind, Me.mnuReports, Me.mnuTools, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Text = "&File"
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpenDb, Me.MenuItem5, Me.mnuFirstItem, Me.mnuPreviousItem, Me.mnuNextItem, Me.mnuLastItem, Me.MenuItem1, Me.mnuSelectPrinter, Me.MenuItem3, Me.mnuExit})
        Me.mnuOpenDb.Text = "&Open..."
        Me.MenuItem5.Text = "-"
        Me.mnuFirstItem.Text = "&First item.."
        Me.mnuPreviousItem.Text = "&Previous item.."
        Me.mnuNextItem.Text = "&Next item.."
        Me.mnuLastItem.Text = "&Last item.."
        Me.MenuItem1.Text = "-"
        Me.mnuSelectPrinter.Text = "&Select printer..."
        Me.MenuItem3.Text = "-"
        Me.mnuExit.Text = "E&xit"
        '
        'mnuFind
        '
        Me.mnuFind.Text = "F&ind"
        Me.mnuFind.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFindAnything, Me.mnuFindDialog, Me.MenuItem4, Me.mnuClearSearch})
        Me.mnuFindAnything.Text = "Find &anything..."
        Me.mnuFindDialog.Text = "&Find..."
        Me.MenuItem4.Text = "-"
        Me.mnuClearSearch.Text = "&Clear search"
        '
        'mnuReports
        '
        Me.mnuReports.Text = "&Reports"
        Me.mnuReports.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDetailedReport, Me.MenuItem7, Me.mnuReports001, Me.mnuReports002, Me.mnuReports003, Me.mnuReports004, Me.mnuReports005, Me.mnuReports006, Me.mnuReports007, Me.mnuReports008, Me.mnuReports009, Me.mnuReports010, Me.mnuReports011, Me.mnuReports012, Me.mnuReports013, Me.mnuReports014, Me.mnuReports015, Me.mnuReports016, Me.mnuReports017, Me.mnuReports018, Me.mnuReports019, Me.mnuReports020, Me.mnuSetup, Me.mnuSetupReportDialog, Me.mnuSepUpgrade, Me.mnuUpgrade})
        Me.mnuDetailedReport.Text = "&Detailed report"
        Me.MenuItem7.Text = "-"
        Me.mnuReports001.Text = "Report 1"
        Me.mnuReports002.Text = "Report 2"
        Me.mnuReports003.Text = "Report 3"
        Me.mnuReports004.Text = "Report 4"
        Me.mnuReports005.Text = "Report 5"
        Me.mnuReports006.Text = "Report 6"
        Me.mnuReports007.Text = "Report 7"
        Me.mnuReports008.Text = "Report 8"
        Me.mnuReports009.Text = "Report 9"
        Me.mnuReports010.Text = "Report 10"
        Me.mnuReports011.Text = "Report 11"
        Me.mnuReports012.Text = "Report 12"
        Me.mnuReports013.Text = "Report 13"
        Me.mnuReports014.Text = "Report 14"
        Me.mnuReports015.Text = "Report 15"
        Me.mnuReports016.Text = "Report 16"
        Me.mnuReports017.Text = "Report 17"
        Me.mnuReports018.Text = "Report 18"
        Me.mnuReports019.Text = "Report 19"
        Me.mnuReports020.Text = "Report 20"
        Me.mnuSetup.Text = "-"
        Me.mnuSetupReportDialog.Text = "&Setup reports..."
        Me.mnuSepUpgrade.Text = "-"
        Me.mnuUpgrade.Text = "&Upgrade"
        '
        'mnuTools
        '
        Me.mnuTools.Text = "&Tools"
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBackup, Me.mnuRestore, Me.MenuItem6, Me.mnuRebuildIndex, Me.mnuEditDefFile, Me.MenuItem8, Me.mnuStartOver, Me.MenuItem10, Me.mnuSetPassword, Me.mnuSetupItems})
        Me.mnuBackup.Text = "&Backup..."
        Me.mnuRestore.Text = "&Restore..."
        Me.MenuItem6.Text = "-"
        Me.mnuRebuildIndex.Text = "Rebuild &index"
        Me.mnuEditDefFile.Text = "&Edit definition file"
        Me.MenuItem8.Text = "-"
        Me.mnuStartOver.Text = "&Start over..."
        Me.MenuItem10.Text = "-"
        Me.mnuSetPassword.Text = "Set &password..."
        Me.mnuSetupItems.Text = "Setup i&tems..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Text = "&Help"
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpContents, Me.MenuItem9, Me.mnuDebug, Me.mnuCreateRandomData, Me.MenuItem2, Me.mnuAbout})
        Me.mnuHelpContents.Text = "&Contents"
        Me.MenuItem9.Text = "-"
        Me.mnuDebug.Text = "&Debug"
        Me.mnuCreateRandomData.Text = "Create &random data..."
        Me.MenuItem2.Text = "-"
        Me.mnuAbout.Text = "&About..."
        Me.mnuOpenDb.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuFindAnything.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        '
        'ImageList1, imgList100by100: plain filled squares stand in for the lookup, calendar,
        'attach and refresh icons and for the no-picture image.
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.Images.Add(FilledSquare(16, System.Drawing.Color.SteelBlue))
        Me.ImageList1.Images.Add(FilledSquare(16, System.Drawing.Color.IndianRed))
        Me.ImageList1.Images.Add(FilledSquare(16, System.Drawing.Color.SeaGreen))
        Me.ImageList1.Images.Add(FilledSquare(16, System.Drawing.Color.Goldenrod))
        Me.imgList100by100.ImageSize = New System.Drawing.Size(100, 100)
        Me.imgList100by100.Images.Add(FilledSquare(100, System.Drawing.Color.Gainsboro))
        Me.imgList24by24.ImageSize = New System.Drawing.Size(24, 24)
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbarAdd, Me.tbarEdit, Me.tbarDelete, Me.tbarCopy, Me.tbarPrint, Me.ToolBarButton1, Me.tbarFirst, Me.tbarPrev, Me.tbarNext, Me.tbarLast, Me.ToolBarButton2, Me.tbarSaveTop, Me.tbarCancelTop, Me.ToolBarButton5, Me.tbarRefresh})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(60, 24)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.tbarAdd.Text = "Add"
        Me.tbarEdit.Text = "Edit"
        Me.tbarDelete.Text = "Delete"
        Me.tbarCopy.Text = "Copy"
        Me.tbarPrint.Text = "Print"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbarFirst.Text = "First"
        Me.tbarPrev.Text = "Previous"
        Me.tbarNext.Text = "Next"
        Me.tbarLast.Text = "Last"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbarSaveTop.Text = "Save"
        Me.tbarCancelTop.Text = "Cancel"
        Me.ToolBarButton5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbarRefresh.Text = "Refresh"
        '
        'StatusBar1
        '
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBarPanel1.Width = 200
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel3.Width = 80
        '
        'pnlGlobal
        '
        Me.pnlGlobal.Controls.Add(Me.pnlWork)
        Me.pnlGlobal.Controls.Add(Me.Splitter1)
        Me.pnlGlobal.Controls.Add(Me.pnlListBox)
        Me.pnlGlobal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGlobal.Name = "pnlGlobal"
        '
        'pnlListBox
        '
        Me.pnlListBox.Controls.Add(Me.lstItem)
        Me.pnlListBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlListBox.Name = "pnlListBox"
        Me.pnlListBox.Width = 200
        '
        'lstItem
        '
        Me.lstItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstItem.IntegralHeight = False
        Me.lstItem.Name = "lstItem"
        Me.lstItem.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Width = 4
        '
        'pnlWork
        '
        Me.pnlWork.AutoScroll = True
        Me.pnlWork.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWork.Name = "pnlWork"
        Me.pnlWork.TabIndex = 1
        '
        'timerDebug
        '
        Me.timerDebug.Interval = 1000
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(600, 700)
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Images (*.bmp;*.gif;*.jpg;*.jpeg;*.png)|*.bmp;*.gif;*.jpg;*.jpeg;*.png|All files (*.*)|*.*"
        '
        'frmMain2
        '
        Me.ClientSize = New System.Drawing.Size(792, 553)
        Me.Controls.Add(Me.pnlGlobal)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu
        Me.Name = "frmMain2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Collect"
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' A square of one colour, for the image lists.
    ''' </summary>
    Private Function FilledSquare(ByVal aiSize As Integer, ByVal aoColor As System.Drawing.Color) As System.Drawing.Bitmap
        Dim loBitmap As New System.Drawing.Bitmap(aiSize, aiSize)
        Dim loGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(loBitmap)
        loGraphics.Clear(aoColor)
        loGraphics.Dispose()
        Return loBitmap
    End Function
End Class

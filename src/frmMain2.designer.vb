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
End Class

Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets a fresh copy of the sample collection with three items, its own settings
''' folder, and the main window as the program starts it. Modal windows are answered from a timer.
''' </summary>
Public MustInherit Class UiTest
    Implements IDisposable

    Protected Folder As String
    Protected Main As frmMain2
    Private Answers As New Queue
    Private Answered As New ArrayList
    Private WithEvents Ticker As New Timer With {.Interval = 100}
    Protected Messages As New ArrayList

    Protected Const Items As String = "ID=A1" & vbTab & "Title=FIRST BOOK" & vbTab & "Category=Books" & vbTab & "Colors=Blue, Red" & vbTab & "Acquired=1/2/2020" & vbTab & "Price=$1.50" & vbTab & "Quantity=3" & vbTab & "Signed=True" & vbTab & "Notes=line one\nline two" & vbTab & "Picture=" & vbLf & _
        "ID=B2" & vbTab & "Title=SECOND" & vbTab & "Category=Coins" & vbTab & "Notes=old coin" & vbLf & "ID=C3" & vbTab & "Title=THIRD" & vbTab & "Category=Stamps" & vbLf

    Protected Sub New()
        Folder = Path.Combine(Path.GetTempPath(), "collect-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Folder, "config"))
        For Each lsFile As String In Directory.GetFiles(Path.Combine(AppContext.BaseDirectory, "Sample"))
            File.Copy(lsFile, Path.Combine(Folder, Path.GetFileName(lsFile)))
        Next
        ' The program takes a lookup's first list from <field>.default beside the running program.
        File.Copy(Path.Combine(AppContext.BaseDirectory, "Category.default"), Path.Combine(Application.StartupPath, "Category.default"), True)
        File.WriteAllText(Data, Items)
        File.WriteAllText(Path.Combine(Folder, "Colors.txt"), "Blue" & vbLf & "Green" & vbLf & "Red" & vbLf)
        Main = StartCollect(Def)
        Ticker.Start()
    End Sub

    Protected ReadOnly Property Def As String
        Get
            Return Path.Combine(Folder, "Sample.def")
        End Get
    End Property

    Protected ReadOnly Property Data As String
        Get
            Return Path.Combine(Folder, "sampledata.txt")
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Stop()
        For Each f As Form In New ArrayList(Application.OpenForms)
            f.Dispose()
        Next
        Directory.Delete(Folder, True)
        Assert.Equal(0, Answers.Count)
        Assert.DoesNotContain(Messages.ToArray(), Function(m) CStr(m).StartsWith("unexpected"))
    End Sub

    ''' <summary>
    ''' Queues answers for the next modal windows, one each, in order.
    ''' </summary>
    Protected Sub Answer(ByVal ParamArray aoAnswers() As Action(Of Form))
        For Each loAnswer As Action(Of Form) In aoAnswers
            Answers.Enqueue(loAnswer)
        Next
    End Sub

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        Dim f As Form = Nothing
        For Each loOpen As Form In Application.OpenForms
            If loOpen.Visible And loOpen.Modal And Not Answered.Contains(loOpen) Then f = loOpen
        Next
        If f Is Nothing Then Exit Sub
        Answered.Add(f)
        AddHandler f.VisibleChanged, Sub() If Not f.Visible Then Answered.Remove(f)
        ' A window no answer was queued for is closed, and the test fails.
        If Answers.Count = 0 Then Answers.Enqueue(New Action(Of Form)(Sub(x) x.Close())) : Messages.Add("unexpected " & f.Text)
        Dim loField As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If Not loField Is Nothing Then Messages.Add(loField.GetValue(f))
        Dim loAnswer As Action(Of Form) = CType(Answers.Dequeue(), Action(Of Form))
        f.BeginInvoke(New Action(Sub()
                                     Try
                                         loAnswer(f)
                                     Catch ex As Exception
                                         Messages.Add("unexpected " & ex.ToString())
                                         f.Close()
                                     End Try
                                 End Sub))
    End Sub

    ''' <summary>
    ''' An answer that clicks the button with this caption.
    ''' </summary>
    Protected Shared Function Click(ByVal asCaption As String) As Action(Of Form)
        Return Sub(f) ClickButton(f, asCaption)
    End Function

    Protected Shared Sub ClickButton(ByVal ctl As Control, ByVal asCaption As String)
        For Each c As Control In ctl.Controls
            If TypeOf c Is Button And Replace(c.Text, "&", "") = asCaption Then CType(c, Button).PerformClick() : Exit Sub
            ClickButton(c, asCaption)
        Next
    End Sub

    ''' <summary>
    ''' An answer for an InputBox: types the value and clicks OK.
    ''' </summary>
    Protected Shared Function Reply(ByVal asValue As String) As Action(Of Form)
        Return Sub(f)
                   For Each c As Control In f.Controls
                       If TypeOf c Is TextBox Then c.Text = asValue
                   Next
                   ClickButton(f, "OK")
               End Sub
    End Function

    ''' <summary>
    ''' An answer for Mono's file dialog: goes to the Personal folder first (the folder it
    ''' remembers may be gone, and then a typed path is not opened), types the path and opens it.
    ''' A folder selected in the dialog's list would be opened instead, so none is.
    ''' </summary>
    Protected Shared Function OpenFile(ByVal asPath As String) As Action(Of Form)
        Return Sub(f)
                   For Each c As Control In f.Controls
                       For Each b As Control In c.Controls
                           If b.Text = "Personal" Then Raise(b, "OnClick", EventArgs.Empty)
                       Next
                   Next
                   For Each c As Control In f.Controls
                       If TypeOf c Is ListView Then CType(c, ListView).SelectedItems.Clear()
                       If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList Then c.Text = asPath
                   Next
                   ClickButton(f, "Open")
               End Sub
    End Function

    ''' <summary>
    ''' Raises a protected event method of a control (OnKeyDown, OnEnter, OnLeave...) as the
    ''' window system would.
    ''' </summary>
    Protected Shared Sub Raise(ByVal ctl As Object, ByVal asMethod As String, ByVal e As EventArgs)
        ctl.GetType().GetMethod(asMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(ctl, New Object() {e})
    End Sub

    Protected Shared Sub Press(ByVal ctl As Control, ByVal aKey As Keys)
        Raise(ctl, "OnKeyDown", New KeyEventArgs(aKey))
    End Sub

    ''' <summary>
    ''' Types into a field: enters it, sets the text, leaves it.
    ''' </summary>
    Protected Shared Sub Type(ByVal ctl As Control, ByVal asText As String)
        Raise(ctl, "OnEnter", EventArgs.Empty)
        ctl.Text = asText
        Raise(ctl, "OnLeave", EventArgs.Empty)
    End Sub

    Protected Sub Tool(ByVal asButton As String)
        For Each b As ToolBarButton In Main.ToolBar1.Buttons
            If b.Text = asButton Then Raise(Main.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(b))
        Next
    End Sub

    Protected Shared Sub WritePng(ByVal asPath As String)
        Directory.CreateDirectory(Path.GetDirectoryName(asPath))
        Using loBitmap As New Bitmap(150, 120)
            loBitmap.Save(asPath, Imaging.ImageFormat.Png)
        End Using
    End Sub

    Protected Function Field(ByVal asType As String, ByVal aiNumber As Integer) As Control
        Return Main.GetControlByTypeAndNumber(asType, aiNumber)
    End Function

    Protected Function ListItems() As String
        Return Join(New ArrayList(Main.lstItem.Items).ToArray(), ",") & ""
    End Function

    Protected ReadOnly Property Mode As String
        Get
            Return Main.StatusBarPanel3.Text
        End Get
    End Property
End Class

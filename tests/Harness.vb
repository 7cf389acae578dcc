Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Form_Data as a user would: in a fresh working folder, on the test's own thread, whose
''' messages it pumps. Each message box or dialog is handed to OnDialog, which answers it by
''' default with the button named by Answer; the dialogs' captions are kept in Dialogs.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public ReadOnly Folder As String
    Public Form As Form_Data
    Public Answer As String = "OK"
    Public OnDialog As Action(Of Form) = AddressOf Press
    Public ReadOnly Dialogs As New List(Of String)
    Private ReadOnly Answered As New List(Of Form)
    Private ReadOnly OldFolder As String
    Private WithEvents DialogTimer As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        OldFolder = Environment.CurrentDirectory
        Folder = Path.Combine(Path.GetTempPath(), "wstest" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        DialogTimer.Start()
    End Sub

    ''' <summary>
    ''' Creates the working folder's database with site 0 and these links on it before the form
    ''' opens, for a test to fill further and save.
    ''' </summary>
    Public Function Seed(ByVal ParamArray Links() As String) As XmlDatabase
        Dim Db As New XmlDatabase(Path.Combine(Folder, "wsdatabase.xml"), Path.Combine(Folder, "wsdatabase.xsd"))
        Db.CreateDatabaseFiles()
        Db.AddEmptySite()
        For Each Link As String In Links
            Db.AddLink(0, Link, Now, "New")
        Next
        Return Db
    End Function

    ''' <summary>
    ''' Saves a database whose site 0 is the given site, to be crawled.
    ''' </summary>
    Public Sub SeedSite(ByVal Address As String, ByVal Follow As String, ByVal Find As String, ByVal Levels As Integer)
        Dim Db As XmlDatabase = Seed()
        Dim Row As DataRow = Db.GetDataSet.Tables(0).Rows(0)
        Row(1) = Address : Row(2) = Follow : Row(3) = Find : Row(4) = Levels
        Save(Db)
    End Sub

    Public Sub Save(ByVal Db As XmlDatabase)
        Dim Saved As Boolean
        AddHandler Db.Saved, Sub(sender, e) Saved = True
        Db.SaveThreading()
        WaitFor(Function() Saved)
    End Sub

    ''' <summary>
    ''' Opens the main window and waits until its database is ready.
    ''' </summary>
    Public Function Start() As Form_Data
        Form = New Form_Data
        Form.Show()
        WaitReady()
        Return Form
    End Function

    ''' <summary>
    ''' Searches the links on the Search links tab and waits for the results.
    ''' </summary>
    Public Sub Search(ByVal Expression As String)
        Form.TabControl_Data.SelectedIndex = 4
        Form.TextBox_Expression.Text = Expression
        Form.Button_Search.PerformClick()
        WaitReady()
    End Sub

    Public ReadOnly Property Data As DataSet
        Get
            Return CType(Form.DataGrid_Sites.DataSource, DataSet)
        End Get
    End Property

    Public Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 30)
        Dim Deadline As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Deadline Then Throw New TimeoutException("Condition not met in " & Seconds & " s")
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Waits until the form is idle, its grids bound again after a background job.
    ''' </summary>
    Public Sub WaitReady()
        WaitFor(Function() Form.StatusBarPanel_Message.Text = "Ready" AndAlso Form.DataGrid_Sites.DataSource IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Waits until no download runs any more and the database is up to date.
    ''' </summary>
    Public Sub WaitDownloads()
        WaitFor(Function() Form.StatusBarPanel_Downloads.Text = "0 downloads")
        WaitReady()
    End Sub

    ''' <summary>
    ''' Types into a box and moves on, as a user does, so that its Leave handler runs.
    ''' </summary>
    Public Sub Type(ByVal Box As Control, ByVal Text As String)
        Box.Select()
        Box.Text = Text
        Form.TextBox_LinkPatternToFind.Parent.SelectNextControl(Box, True, True, True, True)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Hands a key press to the window of the control that has the focus, as the keyboard does.
    ''' </summary>
    Public Sub PressKey(ByVal Key As Keys)
        Const WM_KEYDOWN As Integer = &H100
        Application.DoEvents()
        Form.ActiveControl.WindowTarget.OnMessage(Message.Create(Form.ActiveControl.Handle, WM_KEYDOWN, New IntPtr(Key), IntPtr.Zero))
    End Sub

    ''' <summary>
    ''' Clicks with the X server's pointer (xdotool), so that a menu takes the clicks as it takes a
    ''' user's. Each click is x, y and button, in the control's coordinates, a second apart.
    ''' </summary>
    Public Sub Click(ByVal Target As Control, ByVal ParamArray Clicks() As Integer)
        Dim Script As New StringBuilder
        For i As Integer = 0 To Clicks.Length - 1 Step 3
            Dim At As System.Drawing.Point = Target.PointToScreen(New System.Drawing.Point(Clicks(i), Clicks(i + 1)))
            Script.AppendFormat("mousemove {0} {1} click {2} sleep 1 ", At.X, At.Y, Clicks(i + 2))
        Next
        Dim Tool As Process = Process.Start("xdotool", Script.ToString())
        WaitFor(Function() Tool.HasExited)
    End Sub

    Public Sub Press(ByVal Dialog As Form)
        Press(Dialog, Answer)
    End Sub

    Public Sub Press(ByVal Dialog As Form, ByVal ButtonText As String)
        For Each Button As Control In Dialog.Controls
            If TypeOf Button Is Button AndAlso Button.Text = ButtonText Then
                CType(Button, Button).PerformClick()
                Exit Sub
            End If
        Next
    End Sub

    Private Sub DialogTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles DialogTimer.Tick
        For Each Dialog As Form In Application.OpenForms
            If Dialog.Modal AndAlso Not Answered.Contains(Dialog) Then
                Answered.Add(Dialog)
                Dialogs.Add(Dialog.Text)
                ' Handled after this tick, so that a dialog which the answer opens gets its own.
                Dialog.BeginInvoke(OnDialog, Dialog)
                Exit Sub
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DialogTimer.Stop()
        If Form IsNot Nothing Then Form.Dispose()
        Environment.CurrentDirectory = OldFolder
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>
''' A small web site on 127.0.0.1 that serves the pages added to it and answers 404 to the rest.
''' </summary>
Public Class TestSite
    Implements IDisposable

    Public ReadOnly Root As String
    Private ReadOnly Listener As New HttpListener
    Private ReadOnly Pages As New Dictionary(Of String, KeyValuePair(Of String, Byte()))
    Private ReadOnly Delays As New Dictionary(Of String, Integer)
    Private ReadOnly FailedRequests As New Dictionary(Of String, Integer)
    Private ReadOnly Requests As New Dictionary(Of String, Integer)

    Public Sub New()
        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port As Integer = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()
        Root = "http://127.0.0.1:" & Port & "/"
        Listener.Prefixes.Add(Root)
        Listener.Start()
        Listener.BeginGetContext(AddressOf Serve, Nothing)
    End Sub

    ''' <summary>
    ''' A page added with a delay answers that many milliseconds late; one added with a failed
    ''' request answers 500 to that request of its own, counted from 1.
    ''' </summary>
    Public Sub Add(ByVal PagePath As String, ByVal Body As String, Optional ByVal ContentType As String = "text/html", Optional ByVal Delay As Integer = 0, Optional ByVal FailedRequest As Integer = 0)
        SyncLock Pages
            Pages(PagePath) = New KeyValuePair(Of String, Byte())(ContentType, Encoding.UTF8.GetBytes(Body))
            Delays(PagePath) = Delay
            FailedRequests(PagePath) = FailedRequest
        End SyncLock
    End Sub

    Private Sub Serve(ByVal Result As IAsyncResult)
        Dim Context As HttpListenerContext
        Try
            Context = Listener.EndGetContext(Result)
            Listener.BeginGetContext(AddressOf Serve, Nothing)
        Catch ex As Exception
            Exit Sub
        End Try
        Dim Page As KeyValuePair(Of String, Byte())
        Dim Found As Boolean
        Dim Delay, Failed, Count As Integer
        SyncLock Pages
            Found = Pages.TryGetValue(Context.Request.Url.AbsolutePath, Page)
            Delays.TryGetValue(Context.Request.Url.AbsolutePath, Delay)
            FailedRequests.TryGetValue(Context.Request.Url.AbsolutePath, Failed)
            Requests.TryGetValue(Context.Request.Url.AbsolutePath, Count)
            Count += 1
            Requests(Context.Request.Url.AbsolutePath) = Count
        End SyncLock
        Thread.Sleep(Delay)
        If Found AndAlso Count = Failed Then
            Context.Response.StatusCode = 500
        ElseIf Found Then
            Context.Response.ContentType = Page.Key
            Context.Response.ContentLength64 = Page.Value.Length
            Context.Response.OutputStream.Write(Page.Value, 0, Page.Value.Length)
        Else
            Context.Response.StatusCode = 404
        End If
        Context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub
End Class

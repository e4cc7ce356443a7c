Imports System.Net
Imports System.Threading

''' <summary>
''' Does the ActiveX host's part, as the example does: the control docked in a shown form, its
''' events written down. Pages are served on 127.0.0.1, each titled with its own path.
''' </summary>
Friend Class Host
    Implements IDisposable

    Public Shared ReadOnly Root As String = Serve()
    Public ReadOnly Form As New Form With {.Width = 1024, .Height = 800}
    Public WithEvents Control As WebBrowserNet = CreateObject("DotNetActiveX.WebBrowserNet")
    Public ReadOnly Events As New List(Of String)

    Public Sub New()
        Control.Dock = DockStyle.Fill
        Form.Controls.Add(Control)
        Form.Show()
        Application.DoEvents()
    End Sub

    Private Shared Function Serve() As String
        Dim port As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim listener As New HttpListener
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Dim server As New Thread(
            Sub()
                Do
                    Dim context As HttpListenerContext = listener.GetContext()
                    Dim title As String = Uri.UnescapeDataString(context.Request.Url.AbsolutePath.Substring(1))
                    Dim body As Byte() = Text.Encoding.UTF8.GetBytes(Page(title))
                    context.Response.OutputStream.Write(body, 0, body.Length)
                    context.Response.Close()
                Loop
            End Sub) With {.IsBackground = True}
        server.Start()
        Return String.Format("127.0.0.1:{0}/", port)
    End Function

    ''' <summary>A page whose title and body are the given text.</summary>
    Public Shared Function Page(title As String) As String
        Return String.Format("<html><head><title>{0}</title></head><body>{0}</body></html>", title)
    End Function

    ''' <summary>Pumps messages until the condition holds or the seconds pass.</summary>
    Public Shared Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim limit As Date = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > limit
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return condition()
    End Function

    ''' <summary>Runs the action, then pumps until PageLoaded has been raised once more.</summary>
    Public Function Load(action As Action, Optional seconds As Integer = 10) As Boolean
        Dim count As Integer = Events.Where(Function(e) e = "PageLoaded").Count
        action()
        Return WaitFor(Function() Events.Where(Function(e) e = "PageLoaded").Count > count, seconds)
    End Function

    Public ReadOnly Property Tabs As TabControl
        Get
            Return Find(Of TabControl)("tabControl_webBrowsers")
        End Get
    End Property

    ''' <summary>The captions of the tabs, in order.</summary>
    Public Function Captions() As String()
        Return Tabs.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray()
    End Function

    ''' <summary>Clicks one of the control's own buttons.</summary>
    Public Sub Click(name As String)
        Find(Of Button)(name).PerformClick()
    End Sub

    ''' <summary>Types an address in the URL box and presses Enter.</summary>
    Public Sub Type(address As String)
        Dim box As TextBox = Find(Of TextBox)("tb_Url")
        box.Text = address
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {New KeyEventArgs(Keys.Enter)})
    End Sub

    ''' <summary>
    ''' Runs a call that shows a modal box; once the box is up, hands it to answer, closes it and
    ''' returns the message it showed (Mono keeps a message box's text in msgbox_text), or Nothing
    ''' when no box came up.
    ''' </summary>
    Public Shared Function Modal(showing As Action, Optional answer As Action(Of Form) = Nothing) As String
        Dim message As String = Nothing
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                If box Is Nothing Then Return
                timer.Stop()
                If answer IsNot Nothing Then answer(box)
                Dim text As Reflection.FieldInfo = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                message = If(text Is Nothing, box.Text, text.GetValue(box))
                box.Close()
            End Sub
        timer.Start()
        showing()
        WaitFor(Function() message IsNot Nothing, 1)
        timer.Dispose()
        Return message
    End Function

    ''' <summary>A trust-list file holding the given host names.</summary>
    Public Shared Function TrustFile(ParamArray hosts As String()) As String
        Dim name As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(name, hosts)
        Return name
    End Function

    Public Function Find(Of T As Control)(name As String) As T
        Return Control.Controls.Find(name, True)(0)
    End Function

    Private Sub Control_PageLoaded() Handles Control.PageLoaded
        Events.Add("PageLoaded")
    End Sub

    Private Sub Control_InvalidSiteConfiance(msg As String) Handles Control.InvalidSiteConfiance
        Events.Add("Invalid: " & msg)
    End Sub

    Private Sub Control_FocusOnCtrl(sender As String) Handles Control.FocusOnCtrl
        Events.Add("Focus: " & sender)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub
End Class

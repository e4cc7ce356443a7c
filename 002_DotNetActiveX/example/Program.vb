Imports Microsoft.Win32

''' <summary>
''' Does the ActiveX host's part: creates the control by its ProgId as a COM host does, docks it
''' in a form, writes its events to the console and opens the address given on the command line,
''' with the trust-list file given after it. With /register or /unregister it does the
''' registration tool's part instead.
''' </summary>
Public Module Program
    Private WithEvents Browser As DotNetActiveX.WebBrowserNet

    <STAThread>
    Sub Main(args As String())
        If args.Length > 0 AndAlso (args(0) = "/register" OrElse args(0) = "/unregister") Then
            Register(args(0) = "/register")
            Return
        End If

        Dim form As New Form With {.Text = "WebBrowserNet", .Width = 1024, .Height = 800}
        Browser = CreateObject("DotNetActiveX.WebBrowserNet")
        Browser.Dock = DockStyle.Fill
        form.Controls.Add(Browser)
        If args.Length > 1 Then Browser.FileSiteConfiance = args(1)
        If args.Length > 0 Then AddHandler form.Shown, Sub() Browser.Url = args(0)
        Application.Run(form)
    End Sub

    ''' <summary>Creates the class's key and lets the class register itself, or the reverse.</summary>
    Public Sub Register(register As Boolean)
        Dim key As String = "CLSID\" & GetType(DotNetActiveX.WebBrowserNet).GUID.ToString("B")
        If register Then
            Registry.ClassesRoot.CreateSubKey(key & "\InprocServer32").Close()
            DotNetActiveX.WebBrowserNet.RegisterClass("HKEY_CLASSES_ROOT\" & key)
        Else
            DotNetActiveX.WebBrowserNet.UnregisterClass("HKEY_CLASSES_ROOT\" & key)
            Registry.ClassesRoot.DeleteSubKeyTree(key, False)
        End If
        Console.WriteLine("HKEY_CLASSES_ROOT\" & key)
    End Sub

    Private Sub Browser_PageLoaded() Handles Browser.PageLoaded
        Console.WriteLine("PageLoaded " & Browser.Url)
    End Sub

    Private Sub Browser_InvalidSiteConfiance(msg As String) Handles Browser.InvalidSiteConfiance
        Console.WriteLine("InvalidSiteConfiance " & msg)
    End Sub

    Private Sub Browser_FocusOnCtrl(sender As String) Handles Browser.FocusOnCtrl
        Console.WriteLine("FocusOnCtrl " & sender)
    End Sub
End Module

Imports Microsoft.Win32

''' <summary>
''' Tabs, display styles, multi-tab, the parameters dialog, emulation, script errors, printing,
''' size, parent window, focus and COM registration.
''' </summary>
Public Class ControlTests
    ''' <summary>
    ''' Four Add clicks with MaxTab 3 stop at three tabs, with the last one selected; Tab reports it
    ''' as a string counted from one. Four Delete clicks stop at one tab, never zero.
    ''' </summary>
    <Fact>
    Public Sub AddAndDeleteButtonsKeepBetweenOneTabAndMaxTab()
        Using host As New Host
            host.Control.MaxTab = 3
            For i As Integer = 1 To 4
                host.Click("bt_add")
            Next
            Assert.Equal(3, host.Control.TabCount)
            Assert.Equal("3", host.Control.Tab)

            For i As Integer = 1 To 4
                host.Click("bt_DeleteTab")
            Next
            Assert.Equal(1, host.Control.TabCount)
        End Using
    End Sub

    ''' <summary>
    ''' Deleting the middle tab must also drop its stored state: the next DocumentText write is
    ''' expected to replace the HTML tab's caption, now in second place.
    ''' </summary>
    <Fact>
    Public Sub DeletingATabKeepsTabInfoInStep()
        Using host As New Host
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "First"))
            Assert.True(host.Load(Sub() host.Control.SetUrl(Host.Root & "Second", -1)))
            Assert.True(host.Load(Sub() host.Control.SetDocumentHtml("<title>Html</title>", -1)))

            host.Control.Tab = "2"
            host.Click("bt_DeleteTab")
            Assert.Equal({"First", "Html"}, host.Captions())

            Assert.True(host.Load(Sub() host.Control.DocumentText = "<title>Again</title>"))
            Assert.Equal({"First", "Again"}, host.Captions())
        End Using
    End Sub

    ''' <summary>
    ''' Setting 9 is expected to leave the count at 3. TabVisible and TabCaption count from one and
    ''' return False for tab 4; an empty caption is refused.
    ''' </summary>
    <Fact>
    Public Sub TabPropertiesSelectShowCaptionAndCountTabs()
        Using host As New Host
            host.Control.TabCount = 3
            host.Control.TabCount = 9
            Assert.Equal(3, host.Control.TabCount)

            host.Control.Tab = "2"
            Assert.Equal(1, host.Tabs.SelectedIndex)
            Assert.True(host.Control.TabVisible(2, False))
            Assert.False(host.Tabs.TabPages(1).Visible)
            Assert.False(host.Control.TabVisible(4, True))

            Assert.True(host.Control.TabCaption(2, "Two"))
            Assert.False(host.Control.TabCaption(2, ""))
            Assert.False(host.Control.TabCaption(4, "Four"))
            ' An empty part of the pipe-separated list leaves that caption as it was, yet the
            ' property reads back the string exactly as set.
            host.Control.TabTitles = "A||C"
            Assert.Equal({"A", "Two", "C"}, host.Captions())
            Assert.Equal("A||C", host.Control.TabTitles)

            ' Lowering the count keeps the first tab and its caption.
            host.Control.TabCount = 1
            Assert.Equal({"A"}, host.Captions())
        End Using
    End Sub

    ''' <summary>
    ''' Style 0 hides the tabs, the URL box and the button panel. Tab reads "0" and captions cannot
    ''' be set. Each page, even HTML aimed at tab 1, puts its title in the control's Text, while the
    ''' hidden first tab keeps "New Tab".
    ''' </summary>
    <Fact>
    Public Sub ShowStyleChoosesTheVisiblePartsAndTheBrowserUrlLoadsInto()
        Using host As New Host
            host.Control.ShowStyle = 0
            Assert.False(host.Tabs.Visible Or host.Find(Of TextBox)("tb_Url").Visible Or host.Find(Of Panel)("Panel1").Visible)
            Assert.Equal(1, host.Control.TabCount)
            Assert.Equal("0", host.Control.Tab)
            Assert.False(host.Control.TabCaption(1, "One"))
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "Single"))
            Assert.Equal("Single", host.Control.Text)
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "Second"))
            Assert.Equal("Second", host.Control.Text)
            Assert.True(host.Load(Sub() host.Control.SetDocumentHtml(Host.Page("Html"), 1)))
            Assert.Equal("Html", host.Control.Text)
            Assert.Equal("New Tab", host.Tabs.TabPages(0).Text)

            ' Style 1 shows only the tabs, and Url loads into the first tab again.
            host.Control.ShowStyle = 1
            Assert.True(host.Tabs.Visible)
            Assert.False(host.Find(Of TextBox)("tb_Url").Visible Or host.Find(Of Panel)("Panel1").Visible)
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "Tabbed"))
            Assert.Equal("Tabbed", host.Tabs.TabPages(0).Text)

            ' Style 2 shows all three parts, with the tabs placed below the URL box.
            host.Control.ShowStyle = 2
            Assert.True(host.Tabs.Visible And host.Find(Of TextBox)("tb_Url").Visible And host.Find(Of Panel)("Panel1").Visible)
            Assert.True(host.Tabs.Top > host.Find(Of TextBox)("tb_Url").Bottom)
        End Using
    End Sub

    ''' <summary>
    ''' With MaxTab 2 and MultiTab off, a second Url replaces the page in the one tab. The new-tab
    ''' button turns MultiTab and JavaNewTab on and changes its colour. The next Url opens tab 2; at
    ''' the limit, the one after replaces tab 2's page, turns MultiTab off and restores the colour.
    ''' </summary>
    <Fact>
    Public Sub MultiTabOpensNewTabsUntilMaxTabForcesItOff()
        Using host As New Host
            Dim button As Button = host.Find(Of Button)("bt_chxNewTab")
            Dim colour As System.Drawing.Color = button.BackColor
            host.Control.MaxTab = 2
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "One"))
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "Two"))
            Assert.Equal({"Two"}, host.Captions())

            host.Click("bt_chxNewTab")
            Assert.True(host.Control.MultiTab And host.Control.JavaNewTab)
            Assert.NotEqual(colour, button.BackColor)
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "Three"))
            Assert.Equal({"Two", "Three"}, host.Captions())

            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "Four"))
            Assert.Equal({"Two", "Four"}, host.Captions())
            Assert.False(host.Control.MultiTab)
            Assert.Equal(colour, button.BackColor)
        End Using
    End Sub

    ''' <summary>
    ''' Modal answers the dialog from a timer while Click blocks. It reads the site list, the
    ''' script-error box and MaxTab's field, which shows 5, then changes the last two. The control
    ''' is expected to apply them when the dialog closes.
    ''' </summary>
    <Fact>
    Public Sub ParametersDialogShowsAndAppliesItsSettings()
        Using host As New Host
            host.Control.FileSiteConfiance = Host.TrustFile("example.org")
            Dim shown As String = ""
            Host.Modal(Sub() host.Click("bt_Param"),
                       Sub(dialog)
                           Dim maxTab As TextBox = dialog.Controls.Find("tb_MaxTab", True)(0)
                           Dim showError As CheckBox = dialog.Controls.Find("chk_ShowError", True)(0)
                           shown = String.Join("|", dialog.Controls.Find("tb_SiteList", True)(0).Text.Trim(), showError.Checked, maxTab.Text)
                           showError.Checked = False
                           maxTab.Text = "3"
                       End Sub)
            Assert.Equal("example.org|True|5", shown)
            Assert.False(host.Control.ShowErrorScript)
            Assert.Equal(3, host.Control.MaxTab)

            ' A non-numeric MaxTab is expected to be ignored, keeping 3.
            Host.Modal(Sub() host.Click("bt_Param"), Sub(dialog) dialog.Controls.Find("tb_MaxTab", True)(0).Text = "many")
            Assert.Equal(3, host.Control.MaxTab)
        End Using
    End Sub

    <Fact>
    Public Sub EmulationWritesTheLevelForThisProcess()
        Dim path As String = "SOFTWARE\Microsoft\Internet Explorer\MAIN\FeatureControl\FEATURE_BROWSER_EMULATION\"
        Dim name As String = Process.GetCurrentProcess().ProcessName & ".exe"
        Dim level As Func(Of Object) = Function() Registry.CurrentUser.OpenSubKey(path).GetValue(name)
        ' The earlier value is kept so the Finally block can restore or delete it and leave the
        ' registry as it was found.
        Dim before As Object = Registry.CurrentUser.CreateSubKey(path).GetValue(name)
        Using host As New Host
            Try
                Assert.Equal("11.0.0.0", host.Control.BrowserVersion)
                host.Control.Emulation = emul.V9
                Assert.Equal(9000, CInt(level()))
                Assert.Equal(emul.V9, host.Control.Emulation)

                host.Control.Emulation = emul.V12
                Assert.Equal(11001, CInt(level()))
                Assert.Equal(emul.Auto, host.Control.Emulation)

                host.Control.Emulation = emul.V8
                host.Control.Emulation = emul.Auto
                Assert.Equal(11001, CInt(level()))
            Finally
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(path)
                    If before Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, before)
                End Using
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The box shown by TestShowErrorScript(n) is expected to read "True" for both tabs after
    ''' SetDebugState(False) and "False" after SetDebugState(True). Tab 3 does not exist, so no box
    ''' comes up and Modal returns Nothing.
    ''' </summary>
    <Fact>
    Public Sub ScriptErrorSettingReachesEveryTabAndTestShowsTabN()
        Using host As New Host
            host.Control.TabCount = 2
            host.Control.SetDebugState(False)
            Assert.False(host.Control.ShowErrorScript)
            Assert.Equal("True", Host.Modal(Sub() host.Control.TestShowErrorScript(1)))
            Assert.Equal("True", Host.Modal(Sub() host.Control.TestShowErrorScript(2)))
            Assert.Null(Host.Modal(Sub() host.Control.TestShowErrorScript(3)))

            host.Control.SetDebugState(True)
            Assert.Equal("False", Host.Modal(Sub() host.Control.TestShowErrorScript(2)))
        End Using
    End Sub

    ''' <summary>
    ''' In both the tabbed style and style 0's single browser, each print call is expected to end in
    ''' NotImplementedException from the browser it reaches.
    ''' </summary>
    <Fact>
    Public Sub PrintingReachesTheBrowserInEveryStyle()
        Using host As New Host
            Assert.Throws(Of NotImplementedException)(Sub() host.Control.Print())
            Assert.Throws(Of NotImplementedException)(Sub() host.Control.PrintPreview())
            host.Control.ShowStyle = 0
            Assert.Throws(Of NotImplementedException)(Sub() host.Control.Print())
            Assert.Throws(Of NotImplementedException)(Sub() host.Control.PrintPreview())
        End Using
    End Sub

    ''' <summary>
    ''' Docking is turned off first, since Fill would resize the control over the size ReTaille
    ''' sets. The form's handle is widened to Long, and the message is shown if attaching fails.
    ''' </summary>
    <Fact>
    Public Sub ReTailleAndAttachParentActOnTheControlWindow()
        Using host As New Host
            Dim message As String = ""
            host.Control.Dock = DockStyle.None
            Assert.True(host.Control.ReTaille(300, 200, message))
            Assert.Equal(New System.Drawing.Size(300, 200), host.Control.Size)

            Assert.True(host.Control.AttachParent(CType(host.Form.Handle, Long), message), message)
        End Using
    End Sub

    ''' <summary>
    ''' The first event after the form is shown names the control itself. The two takeFocus calls
    ''' together are expected to add one event, naming the URL box.
    ''' </summary>
    <Fact>
    Public Sub FocusEventsNameTheControlThatGotIt()
        Using host As New Host
            Assert.Equal("Focus: WebBrowserNet", host.Events.First())
            host.Events.Clear()
            host.Find(Of Button)("bt_Refresh").Focus()
            host.Control.takeFocus("Browser")
            host.Control.takeFocus()
            host.Find(Of Button)("bt_add").Focus()
            Assert.Equal({"Focus: Refresh", "Focus: Url", "Focus: Add"}, host.Events)
        End Using
    End Sub

    ''' <summary>
    ''' Register(True) creates InprocServer32 and then calls RegisterClass, whose box reads
    ''' "Registered". A Control key and a CodeBase ending in the DLL name are expected.
    ''' </summary>
    <Fact>
    Public Sub ExampleRegistersAndUnregistersTheClass()
        Dim path As String = "CLSID\" & GetType(WebBrowserNet).GUID.ToString("B")
        Assert.Equal("Registered", Host.Modal(Sub() DotNetActiveX.Example.Program.Register(True)))
        Using key As RegistryKey = Registry.ClassesRoot.OpenSubKey(path)
            Assert.NotNull(key.OpenSubKey("Control"))
            Assert.EndsWith("DotNetActiveX.dll", key.OpenSubKey("InprocServer32").GetValue("CodeBase"))
        End Using

        ' A CodeBase is set again so the test can check that UnregisterClass removes it and the
        ' Control key, leaving the CLSID key in place. Register(False) then deletes the whole
        ' tree.
        Using key As RegistryKey = Registry.ClassesRoot.CreateSubKey(path & "\InprocServer32")
            key.SetValue("CodeBase", "kept?")
        End Using
        Assert.Equal("UnRegistered", Host.Modal(Sub() WebBrowserNet.UnregisterClass("HKEY_CLASSES_ROOT\" & path)))
        Using key As RegistryKey = Registry.ClassesRoot.OpenSubKey(path)
            Assert.Null(key.OpenSubKey("Control"))
            Assert.Null(key.OpenSubKey("InprocServer32").GetValue("CodeBase"))
        End Using

        Host.Modal(Sub() DotNetActiveX.Example.Program.Register(False))
        Assert.Null(Registry.ClassesRoot.OpenSubKey(path))
    End Sub
End Class

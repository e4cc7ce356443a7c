''' <summary>
''' Opening addresses, showing HTML, the tab-targeting calls, Back and Forward, and the trust
''' list.
''' </summary>
Public Class BrowsingTests
    <Fact>
    Public Sub UrlBoxEnterAndRefreshLoadTheAddressAgain()
        Using host As New Host
            Assert.True(host.Load(Sub() host.Type(Host.Root & "Typed")))
            Assert.Equal("Typed", host.Tabs.SelectedTab.Text)
            Assert.Equal("http://" & Host.Root & "Typed", host.Control.Url)

            ' Refresh must raise PageLoaded again without adding a tab.
            Assert.True(host.Load(Sub() host.Click("bt_Refresh")))
            Assert.Equal(1, host.Control.TabCount)
        End Using
    End Sub

    ''' <summary>
    ''' The new host name is expected to be appended as a line after the file's existing entry, and
    ''' an https address is expected to be kept as given.
    ''' </summary>
    <Fact>
    Public Sub AddressesWithoutSchemeGetHttpAndOthersKeepTheirs()
        Dim list As String = Host.TrustFile("example.org")
        Using host As New Host
            host.Control.FileSiteConfiance = list
            Assert.True(host.Control.AddSiteConfiance("www.example.net", ""))
            Assert.Equal({"example.org", "www.example.net"}, IO.File.ReadAllLines(list))

            ' The local server speaks only http, so only the stored address is checked, with no
            ' wait for a load.
            host.Control.Url = "https://" & Host.Root & "Secure"
            Assert.Equal("https://" & Host.Root & "Secure", host.Control.Url)
        End Using
    End Sub

    ''' <summary>
    ''' Both HTML writes share one tab whose caption follows the title, the URL box is disabled, and
    ''' Back and Forward step between the two HTML pages.
    ''' </summary>
    <Fact>
    Public Sub DocumentTextOpensTheHtmlTabAndKeepsItsHistory()
        Using host As New Host
            Assert.True(host.Load(Sub() host.Control.DocumentText = Host.Page("Html one")))
            Assert.True(host.Load(Sub() host.Control.DocumentText = Host.Page("Html two")))

            Assert.Equal(1, host.Control.TabCount)
            Assert.Equal("Html two", host.Tabs.SelectedTab.Text)
            Assert.False(host.Find(Of TextBox)("tb_Url").Enabled)

            Assert.True(host.Load(Sub() host.Click("bt_Back")))
            Assert.Equal("Html one", host.Tabs.SelectedTab.Text)
            Assert.True(host.Load(Sub() host.Click("bt_Forward")))
            Assert.Equal("Html two", host.Tabs.SelectedTab.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Url after HTML is expected to open a second tab, and DocumentText then reads the served
    ''' page, which Host.Page builds exactly as the server does.
    ''' </summary>
    <Fact>
    Public Sub AddressAfterHtmlOpensANewTabAndDocumentTextReadsIt()
        Using host As New Host
            Assert.True(host.Load(Sub() host.Control.DocumentText = Host.Page("Html")))
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "Address"))

            Assert.Equal(2, host.Control.TabCount)
            Assert.Equal({"Html", "Address"}, host.Captions())
            Assert.Equal(Host.Page("Address"), host.Control.DocumentText)
        End Using
    End Sub

    ''' <summary>
    ''' In an address tab, Back and Forward are expected to follow the engine's history: Second,
    ''' then First, then Second.
    ''' </summary>
    <Fact>
    Public Sub BackAndForwardInAnAddressTabUseTheBrowserHistory()
        Using host As New Host
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "First"))
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "Second"))

            Assert.True(host.Load(Sub() host.Click("bt_Back")))
            Assert.Equal("First", host.Tabs.SelectedTab.Text)
            Assert.True(host.Load(Sub() host.Click("bt_Forward")))
            Assert.Equal("Second", host.Tabs.SelectedTab.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Index rule, counted from one: -1 adds tab 2, 9 lies past the end and adds tab 3, 1 rewrites
    ''' tab 1, and 0 targets the selected tab, still tab 1. None of these calls turns MultiTab on.
    ''' </summary>
    <Fact>
    Public Sub SetDocumentHtmlTargetsNewCurrentOrNumberedTab()
        Using host As New Host
            Assert.Equal(2, host.Control.SetDocumentHtml(Host.Page("New"), -1))
            Assert.Equal(3, host.Control.SetDocumentHtml(Host.Page("Beyond"), 9))
            Assert.Equal(1, host.Control.SetDocumentHtml(Host.Page("First"), 1))
            Assert.True(Host.WaitFor(Function() host.Tabs.TabPages(0).Text = "First"))

            Assert.Equal(1, host.Control.SetDocumentHtml(Host.Page("Current"), 0))
            Assert.True(Host.WaitFor(Function() host.Tabs.TabPages(0).Text = "Current"))
            Assert.Equal({"Current", "New", "Beyond"}, host.Captions())
            Assert.False(host.Control.MultiTab)

            ' Back from the rewritten first tab is expected to restore the HTML it held before.
            Assert.True(host.Load(Sub() host.Control.SetDocumentHtml(Host.Page("Last"), 1)))
            Assert.True(host.Load(Sub() host.Click("bt_Back")))
            Assert.Equal("Current", host.Tabs.TabPages(0).Text)
        End Using
    End Sub

    ''' <summary>
    ''' SetUrl uses the same targets, and 7 also opens a new tab. Naming tab 1 puts the page in the
    ''' first tab.
    ''' </summary>
    <Fact>
    Public Sub SetUrlTargetsNewCurrentOrNumberedTab()
        Using host As New Host
            Assert.True(host.Load(Sub() Assert.Equal(1, host.Control.SetUrl(Host.Root & "Current", 0))))
            Assert.True(host.Load(Sub() Assert.Equal(2, host.Control.SetUrl(Host.Root & "New", -1))))
            Assert.True(host.Load(Sub() Assert.Equal(3, host.Control.SetUrl(Host.Root & "Beyond", 7))))
            Assert.True(host.Load(Sub() Assert.Equal(3, host.Control.SetUrl(Host.Root & "Numbered", 1))))

            Assert.Equal({"Numbered", "New", "Beyond"}, host.Captions())
            Assert.False(host.Control.MultiTab)
        End Using
    End Sub

    <Fact>
    Public Sub TrustListAddsHostSetAddressesOnlyAndRefusesOthers()
        Dim list As String = Host.TrustFile("example.org")
        Using host As New Host
            host.Control.FileSiteConfiance = list
            Assert.False(host.Load(Sub() host.Type(Host.Root & "Typed"), 2))
            Assert.Equal({"example.org"}, IO.File.ReadAllLines(list))

            Assert.True(host.Load(Sub() host.Control.DocumentText = Host.Page("Html")))
            host.Click("bt_Refresh")
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "First"))
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "Second"))
            Assert.True(host.Control.AddSiteConfiance("http://" & Host.Root, ""))
            Assert.Equal({"example.org", "127.0.0.1"}, IO.File.ReadAllLines(list))

            host.Control.FileSiteConfiance = Host.TrustFile("example.org")
            host.Click("bt_Back")
            Assert.True(Host.WaitFor(Function() host.Events.Contains("Invalid: Domain 127.0.0.1 Not found On Confiance File.")))
            Assert.Single(host.Events, Function(e) e.StartsWith("Invalid"))
        End Using
    End Sub

    ''' <summary>
    ''' Without a trust file, adding fails with "File Not Found". A path to no file is then expected
    ''' to let every typed address load.
    ''' </summary>
    <Fact>
    Public Sub MissingTrustFileRefusesAddingAndThenAcceptsEveryAddress()
        Using host As New Host
            Dim message As String = ""
            Assert.False(host.Control.AddSiteConfiance("example.org", message))
            Assert.Equal("File Not Found", message)

            host.Control.FileSiteConfiance = Host.TrustFile("example.org")
            host.Control.FileSiteConfiance = "/nonexistent/trust.txt"
            Assert.True(host.Load(Sub() host.Type(Host.Root & "Open")))
        End Using
    End Sub
End Class

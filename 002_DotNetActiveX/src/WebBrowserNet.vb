' Hosts a tabbed web browser as a COM-visible Windows Forms control, with a second single browser,
' an address box and buttons for back, forward, refresh, new tab and delete. Callers drive it
' through Url or SetUrl for addresses and through DocumentText or SetDocumentHtml for raw HTML;
' both paths pick or create a tab, record it in TabInfoList (keyed by zero-based tab index) and
' set CurrentBrowser, which Browse, back and forward act on. Each address is checked against
' siteConfiance before loading, and again in the Navigating handler, which cancels pages that fail
' the check and raises InvalidSiteConfiance. MasterTabHtml remembers which tab takes HTML, and
' _JavaNewTab decides whether the next page opens a new tab, up to MaxTab tabs. InitVersionIE
' writes a per-process browser emulation value under the current user's registry key, and the
' shared register functions add the ActiveX entries when the assembly is registered for COM.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

''' <summary>
''' Events reach COM clients through the __IControlEvents source interface, and the AutoDual class
''' interface exposes the public members for both early and late binding under the
''' DotNetActiveX.WebBrowserNet ProgId.
''' </summary>
<ComSourceInterfaces(GetType(__IControlEvents)), ClassInterface(ClassInterfaceType.AutoDual), ProgId("DotNetActiveX.WebBrowserNet")> _
Public Class WebBrowserNet


#Region "Declarations"

    ''' <summary>
    ''' Raised with a fixed label for the inner part that received focus, such as "WebBrowserNet",
    ''' "Url", "Refresh" or "Add".
    ''' </summary>
    Public Event FocusOnCtrl(ByVal sender As String)
    ''' <summary>
    ''' Raised by TheBrowser_DocumentCompleted after the tab caption is set, for every browser that
    ''' handler is attached to.
    ''' </summary>
    Public Event PageLoaded()
    ''' <summary>
    ''' Carries the message from siteConfiance when a navigation is cancelled because its address
    ''' fails IsConfiance.
    ''' </summary>
    Public Event InvalidSiteConfiance(ByVal msg As String)

    ''' <summary>
    ''' Per-tab state keyed by zero-based tab index. Each key must match its tab's position, so
    ''' bt_DeleteTab_Click shifts later keys down by one when a tab is removed. Not every tab is
    ''' sure to have an entry, so lookups go through ContainsKey.
    ''' </summary>
    Private TabInfoList As Dictionary(Of Integer, TabType) = New Dictionary(Of Integer, TabType)

    ''' <summary>
    ''' Browser that Browse, GoBack and GoForward act on. It may be Nothing, and in style 0 it is
    ''' TheSingleBrowser.
    ''' </summary>
    Private CurrentBrowser As ExtendedWebBrowser
    ''' <summary>
    ''' Zero-based index of the tab that receives HTML from DocumentText; -1 means none is chosen
    ''' yet, which starts a search or creates a new tab.
    ''' </summary>
    Private MasterTabHtml As Integer = -1
    Private siteConfiance As SiteConfiance = New SiteConfiance
    Private cpteur As Integer = 0
    ''' <summary>
    ''' Button colour saved in the constructor and restored when multi-tab mode is switched off or
    ''' MaxTab is reached.
    ''' </summary>
    Private MultiTabBackColor As System.Drawing.Color

#End Region

#Region "Properties"

    ''' <summary>
    ''' Set to True by the constructor and changed only by SetDebugState; each browser gets
    ''' ScriptErrorsSuppressed as its negation.
    ''' </summary>
    Private _ShowErrorScript As Boolean
    Public ReadOnly Property ShowErrorScript() As Boolean
        Get

            Return _ShowErrorScript
        End Get
    End Property


    Private _TabTitles As String
    Public Property TabTitles As String
        Set(ByVal value As String)
            _TabTitles = value
            BuildTitles()
        End Set
        Get
            Return _TabTitles
        End Get
    End Property

    ''' <summary>
    ''' Splits _TabTitles on "|" and applies the pieces by position. For example, "A||C" stores "A",
    ''' "" and "C" for tabs 0, 1 and 2, but renames only pages 0 and 2, because an empty title
    ''' leaves the page text alone. Pieces without a matching TabInfoList entry are dropped, and
    ''' nothing happens in style 0 or when the string is empty.
    ''' </summary>
    Private Function BuildTitles() As Object
        If _ShowStyle = 0 Or String.IsNullOrEmpty(_TabTitles) Then
        Else
            Dim Separators(1) As String
            Separators(0) = "|"
            ' StringSplitOptions.None keeps empty pieces, so each piece stays aligned with its tab
            ' index.
            Dim Titles As List(Of String) = _TabTitles.Split(Separators, StringSplitOptions.None).ToList()

            For i As Integer = 0 To Titles.Count - 1
                If TabInfoList.ContainsKey(i) Then
                    TabInfoList(i).TabTitle = Titles(i)
                    If tabControl_webBrowsers.TabCount > i Then
                        If Not String.IsNullOrEmpty(TabInfoList(i).TabTitle) Then
                            tabControl_webBrowsers.TabPages(i).Text = TabInfoList(i).TabTitle
                        End If
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function


    Private _MaxTab As Integer = 5
    ''' <summary>
    ''' Upper bound on the number of tabs, checked by bt_add_Click, the TabCount setter, Url and
    ''' DocumentText; bt_Param_Click can also change it.
    ''' </summary>
    <System.ComponentModel.DefaultValue(5)> _
    Public Property MaxTab() As Integer
        Get
            Return _MaxTab
        End Get
        Set(value As Integer)
            Me._MaxTab = value
        End Set
    End Property


    Private _Emulation As emul = emul.Auto
    <System.ComponentModel.Description("Valide après redémarrage de l'application.")> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Emulation() As emul
        Get
            Return Me._Emulation
        End Get
        Set(value As emul)
            ' Any value outside V7 to V12 falls back to Auto, and the registry value is rewritten
            ' at once through InitVersionIE.
            If String.IsNullOrEmpty(value) Then
                Me._Emulation = emul.Auto
            ElseIf value <> emul.V10 And value <> emul.V11 And value <> emul.V12 And value <> emul.V7 And value <> emul.V8 And value <> emul.V9 Then
                Me._Emulation = emul.Auto
            Else
                Me._Emulation = value
            End If

            ' Writes the normalized choice to the registry; InitVersionIE reads TheSingleBrowser,
            ' which the constructor creates.
            InitVersionIE()

        End Set
    End Property


    ''' <summary>
    ''' Browser shown alone in style 0. It also supplies the installed version that InitVersionIE
    ''' reads.
    ''' </summary>
    Private TheSingleBrowser As ExtendedWebBrowser
    ''' <summary>
    ''' Vertical gap between the tab control and the single browser in their designed positions,
    ''' used to restore style 2 after style 1.
    ''' </summary>
    Private DifHeightWithSingle As Integer
    Private _BrowserVersion As String
    <System.ComponentModel.Description("Donne la version d'IE installé sur le PC")> _
    Public ReadOnly Property BrowserVersion As String
        Get
            ' A new browser is created on every read just to get the installed version; it is
            ' disposed after the read.
            Using tmpBrowser = New ExtendedWebBrowser
                Return tmpBrowser.Version.ToString
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Setting this grows or shrinks the set of tabs; it is ignored in style 0, where reading it
    ''' returns 1.
    ''' </summary>
    Public Property TabCount As Integer
        Set(ByVal Value As Integer)

            If _ShowStyle = 0 Then
                Exit Property
            End If


            ' Tabs are added only when the target is no more than MaxTab; a larger value is
            ' ignored, not clamped. With 2 tabs and Value 4, two tabs are added.
            If (tabControl_webBrowsers.TabCount < Value And Value <= _MaxTab) Then

                For i As Integer = 1 To Value - tabControl_webBrowsers.TabCount
                    ' The address is cleared before each new tab, so the box and _Url do not carry
                    ' over the previous tab's address.
                    tb_Url.Text = ""
                    _Url = tb_Url.Text


                    MakeNewTab()
                    Dim NewInfoTab As TabType = New TabType
                    NewInfoTab.AddHtmlToBackList(String.Empty)
                    ' MakeNewTab has selected the new tab, so SelectedIndex is the new last index
                    ' and serves as the key.
                    TabInfoList.Add(tabControl_webBrowsers.SelectedIndex, NewInfoTab)
                    tb_Url.Enabled = True
                Next

            ElseIf (Value < tabControl_webBrowsers.TabCount) Then
                Dim c As Integer = tabControl_webBrowsers.TabCount

                ' Deletes from the last tab down to index Value by selecting each one and calling
                ' the delete handler, which acts on the selected tab. With 5 tabs and Value 2,
                ' tabs 4, 3 and 2 are removed. The handler never removes the final tab, so Value 0
                ' still leaves one.
                For i As Integer = c - 1 To Value Step -1
                    tabControl_webBrowsers.SelectTab(i)
                    bt_DeleteTab_Click(tabControl_webBrowsers.SelectedTab, New EventArgs)

                Next i

            End If

        End Set
        Get
            If _ShowStyle = 0 Then
                Return 1
            Else
                Return tabControl_webBrowsers.TabCount
            End If
        End Get
    End Property


    ''' <summary>
    ''' One-based tab number passed as a string and converted implicitly for the comparison and the
    ''' subtraction. A valid number n selects index n-1, numbers above TabCount are ignored, and the
    ''' getter returns "0" in style 0.
    ''' </summary>
    Public Property Tab As String
        Set(ByVal Value As String)
            If Value <= tabControl_webBrowsers.TabCount Then
                tabControl_webBrowsers.SelectedIndex = (Value - 1)
            End If
        End Set
        Get
            If _ShowStyle = 0 Then
                Return "0"
            Else
                Return tabControl_webBrowsers.SelectedIndex + 1
            End If

        End Get
    End Property


    Private _ShowStyle As Integer = 2
    ''' <summary>
    ''' 0 shows only the single browser, 1 shows the tabs without address box and panel, and 2 shows
    ''' the tabs with address box and panel.
    ''' </summary>
    <System.ComponentModel.DefaultValue(2)> _
    Public Property ShowStyle As Integer

        Set(ByVal Value As Integer)
            Select Case Value
                Case 0 'SingleWindow
                    CurrentBrowser = TheSingleBrowser
                    TheSingleBrowser.Visible = True
                    tabControl_webBrowsers.Visible = False
                    tb_Url.Visible = False
                    Panel1.Visible = False

                Case 1 'OnlyTab
                    ' Style 1 makes the browser in the selected tab current.
                    For Each ctrl As Object In tabControl_webBrowsers.SelectedTab.Controls
                        If TypeOf ctrl Is ExtendedWebBrowser Then
                            CurrentBrowser = ctrl
                        End If
                    Next

                    ' The tab control takes the single browser's top and size, so the tabs fill
                    ' the area the hidden address bar used. Anchors are set again on all four
                    ' sides afterwards, so it resizes with the control.
                    tabControl_webBrowsers.Anchor = Nothing
                    tabControl_webBrowsers.Top = TheSingleBrowser.Top
                    tabControl_webBrowsers.Size = TheSingleBrowser.Size

                    tabControl_webBrowsers.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom

                    TheSingleBrowser.Visible = False
                    tabControl_webBrowsers.Visible = True
                    tb_Url.Visible = False
                    Panel1.Visible = False
                Case 2 'AddUrl
                    ' Style 1 moves the tab control up to the single browser's Top. Only in that
                    ' case is it shifted down again by DifHeightWithSingle and shortened by the
                    ' same amount.
                    If tabControl_webBrowsers.Top = TheSingleBrowser.Top Then 'First Pass End ReDraw
                        tabControl_webBrowsers.Anchor = Nothing
                        ' Example: if the tab control was designed at Top 40 and the single
                        ' browser sits at 4, DifHeightWithSingle is 36, so the tab control moves
                        ' back to 40 and is made 36 pixels shorter than the single browser.
                        tabControl_webBrowsers.Top = TheSingleBrowser.Top + DifHeightWithSingle
                        tabControl_webBrowsers.Size = New System.Drawing.Size(tabControl_webBrowsers.Size.Width, TheSingleBrowser.Size.Height - DifHeightWithSingle)
                        tabControl_webBrowsers.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
                    End If

                    TheSingleBrowser.Visible = False
                    tabControl_webBrowsers.Visible = True
                    tb_Url.Visible = True
                    Panel1.Visible = True
            End Select

            ' Stored only after the layout change; the Case blocks above do not read the new
            ' style.
            _ShowStyle = Value

        End Set
        Get
            Return _ShowStyle
        End Get
    End Property

    Private _FileSiteConfiance As String
    ''' <summary>
    ''' The name is kept only when siteConfiance accepts the file; on failure the previous name
    ''' stays and the message is discarded.
    ''' </summary>
    Public Property FileSiteConfiance As String
        Set(ByVal Value As String)
            Dim BigRetMsg As String = ""
            If siteConfiance.SetFileName(Value, BigRetMsg) Then
                _FileSiteConfiance = Value
            End If
        End Set
        Get
            Return _FileSiteConfiance
        End Get
    End Property

    ''' <summary>
    ''' True while bt_Refresh_Click reassigns Url, so the setter skips AddConfiance. The setter
    ''' clears it at its end, whatever the outcome.
    ''' </summary>
    Private isRefresh As Boolean = False
    Private _Url As String
    ''' <summary>
    ''' An empty value changes nothing. Otherwise the address goes through siteConfiance, a target
    ''' browser and tab entry are chosen, BuildUrl normalizes it and Browse navigates.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Property Url() As String
        Set(ByVal Value As String)
            Dim BigRetMsg As String = ""
            If Not String.IsNullOrEmpty(Value) Then

                If Not isRefresh Then
                    ' Outside a refresh, the address goes to AddConfiance before the IsConfiance
                    ' check, with BuildUrl passed in as the normalizer.
                    siteConfiance.AddConfiance(Value, BigRetMsg, AddressOf BuildUrl)
                End If

                If siteConfiance.IsConfiance(Value, BigRetMsg, AddressOf BuildUrl) Then

                    ' Reaching MaxTab turns multi-tab mode off and resets the button, so the
                    ' address loads in an existing tab.
                    If tabControl_webBrowsers.TabCount >= _MaxTab Then
                        bt_chxNewTab.BackColor = MultiTabBackColor
                        _JavaNewTab = False
                    End If

                    If Not (_JavaNewTab) Then
                        ' With no current browser, the selected tab is used. If its entry marks it
                        ' as HTML, a new tab is made first so the HTML page is not replaced.
                        If CurrentBrowser Is Nothing Then
                            If TabInfoList.ContainsKey(tabControl_webBrowsers.SelectedIndex) Then
                                If TabInfoList(tabControl_webBrowsers.SelectedIndex).IsHTML() Then
                                    MakeNewTab()
                                End If
                            End If

                            GetBrowserInTab(tabControl_webBrowsers.SelectedTab, CurrentBrowser)
                            If Not TabInfoList.ContainsKey(tabControl_webBrowsers.SelectedIndex) Then
                                Dim TabInfo As TabType = New TabType
                                TabInfo.AddUrlToBackList()
                                TabInfoList.Add(tabControl_webBrowsers.SelectedIndex, TabInfo)
                            End If

                        End If
                    Else

                        ' In multi-tab mode, a new tab is made only when the selected tab already
                        ' has an entry; a selected tab without one is reused, and the new entry is
                        ' added at the selected index.
                        If TabInfoList.ContainsKey(tabControl_webBrowsers.SelectedIndex) Then
                            MakeNewTab()
                        End If
                        GetBrowserInTab(tabControl_webBrowsers.SelectedTab, CurrentBrowser)
                        Dim TabInfo As TabType = New TabType
                        TabInfo.AddUrlToBackList()
                        TabInfoList.Add(tabControl_webBrowsers.SelectedIndex, TabInfo)
                    End If


                    ' _Url is normalized in place by the ByRef BuildUrl, then copied into the
                    ' address box; the TextChanged handler writes the same text back to _Url.
                    _Url = Value
                    BuildUrl(_Url)
                    tb_Url.Text = _Url

                    Browse()

                End If
            End If

            ' Cleared even when the value was empty or failed the check, so a refresh mark never
            ' carries into a later call.
            isRefresh = False

        End Set
        Get
            Return _Url
        End Get
    End Property


    Private _JavaNewTab As Boolean
    ''' <summary>
    ''' When True, the next Url or DocumentText call opens a new tab. bt_chxNewTab_Click toggles it,
    ''' and reaching MaxTab forces it to False.
    ''' </summary>
    Public Property JavaNewTab As Boolean
        Set(ByVal Value As Boolean)
            _JavaNewTab = Value
        End Set
        Get
            Return _JavaNewTab
        End Get
    End Property

    ''' <summary>
    ''' A second name for the same flag as JavaNewTab.
    ''' </summary>
    Public Property MultiTab As Boolean
        Set(ByVal Value As Boolean)
            _JavaNewTab = Value
        End Set
        Get
            Return _JavaNewTab
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Constructeur
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The designer's first tab gets a browser and TabInfoList entry 0, the single browser is
        ' created hidden over the same area, then the emulation value is written. InitVersionIE
        ' must run after TheSingleBrowser exists, because it reads that browser's version.
        _ShowErrorScript = True
        Dim firstTabBrowser As ExtendedWebBrowser = New ExtendedWebBrowser()
        firstTabBrowser.ScriptErrorsSuppressed = Not _ShowErrorScript

        tabControl_webBrowsers.SelectTab(0)
        firstTabBrowser.Parent = tabControl_webBrowsers.SelectedTab
        firstTabBrowser.Dock = DockStyle.Fill
        MultiTabBackColor = bt_chxNewTab.BackColor

        Dim TabInfo As TabType = New TabType
        TabInfo.AddUrlToBackList()
        TabInfoList.Add(0, TabInfo)

        AddHandler firstTabBrowser.DocumentCompleted, AddressOf TheBrowser_DocumentCompleted


        TheSingleBrowser = New ExtendedWebBrowser
        TheSingleBrowser.ScriptErrorsSuppressed = Not _ShowErrorScript
        TheSingleBrowser.Parent = Me
        TheSingleBrowser.Top = 4
        TheSingleBrowser.Visible = False
        ' The single browser is 42 pixels taller than the tab control and starts at Top 4, so it
        ' also covers the address bar area.
        TheSingleBrowser.Height = tabControl_webBrowsers.Height + 42
        TheSingleBrowser.Left = tabControl_webBrowsers.Left
        TheSingleBrowser.Width = tabControl_webBrowsers.Width - 2
        TheSingleBrowser.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        AddHandler TheSingleBrowser.DocumentCompleted, AddressOf TheBrowser_DocumentCompleted

        InitVersionIE()


        ' Computed after TheSingleBrowser is placed at Top 4, so it equals the tab control's Top
        ' minus 4.
        DifHeightWithSingle = tabControl_webBrowsers.Top - TheSingleBrowser.Top

    End Sub

    ''' <summary>
    ''' Writes a DWORD named after the running executable (process name plus ".exe") under the
    ''' current user's FEATURE_BROWSER_EMULATION key, creating the key if it is missing. In Auto
    ''' mode the value follows the installed major version; otherwise it follows _Emulation when
    ''' that label is in the table.
    ''' </summary>
    Private Sub InitVersionIE()
        Dim vIE As String
        Dim myKey As Microsoft.Win32.RegistryKey = Nothing
        Dim ieKeyValue As Microsoft.Win32.RegistryKey = Nothing
        Dim defaultValue As String = "8"
        vIE = ""
        Try


            Dim ThisProcess As Process = Process.GetCurrentProcess()
            ' Maps each version label to the DWORD that is written; labels are "V" followed by a
            ' major version number.
            Dim dico As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
            dico.Add("V7", 7000)
            dico.Add("V8", 8000)
            dico.Add("V9", 9000)
            dico.Add("V10", 10001)
            dico.Add("V11", 11001)
            dico.Add("V12", 12001)


            ' Label of the installed browser's major version; for example, major 11 gives "V11".
            ' In Auto mode, a label missing from the table leaves the registry unchanged.
            vIE = String.Format("V{0}", TheSingleBrowser.Version.Major)

            myKey = Registry.CurrentUser
            ieKeyValue = myKey.OpenSubKey("SOFTWARE\Microsoft\Internet Explorer\MAIN\FeatureControl\FEATURE_BROWSER_EMULATION\", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree, System.Security.AccessControl.RegistryRights.FullControl)

            If ieKeyValue Is Nothing Then
                myKey.CreateSubKey("SOFTWARE\Microsoft\Internet Explorer\MAIN\FeatureControl\FEATURE_BROWSER_EMULATION\", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree).Close()
                ieKeyValue = myKey.OpenSubKey("SOFTWARE\Microsoft\Internet Explorer\MAIN\FeatureControl\FEATURE_BROWSER_EMULATION\", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree, System.Security.AccessControl.RegistryRights.FullControl)

            End If
            If Not ieKeyValue Is Nothing Then


                If _Emulation = emul.Auto Then

                    ' The value already stored for this executable, or Nothing if none has been
                    ' written.
                    Dim ValIE As Object = ieKeyValue.GetValue(String.Format("{0}.exe", ThisProcess.ProcessName))
                    If Not ValIE Is Nothing Then ' première récupération

                        '10001
                        Dim valueLength As Integer = ValIE.ToString.Length
                        ' Keeps the leading version digits of the stored value: 11001 (5
                        ' characters) gives "11" and 8000 (4 characters) gives "8". Any other
                        ' length keeps the initial "8".
                        If valueLength = 5 Then defaultValue = (ValIE.ToString.Substring(0, 2))
                        If valueLength = 4 Then defaultValue = (ValIE.ToString.Substring(0, 1))

                        ' When the texts differ and the installed label is in the table, the value
                        ' is rewritten with the installed version's entry.
                        If vIE <> defaultValue Then
                            If dico.ContainsKey(vIE) Then ieKeyValue.SetValue(String.Format("{0}.exe", ThisProcess.ProcessName), dico(vIE), Microsoft.Win32.RegistryValueKind.DWord)
                        End If
                    Else 'Jamais configurer

                        If dico.ContainsKey(vIE) Then ieKeyValue.SetValue(String.Format("{0}.exe", ThisProcess.ProcessName), dico(vIE), Microsoft.Win32.RegistryValueKind.DWord)
                    End If

                Else

                    ' An explicit choice is written only when the installed major version is at
                    ' least the enum's numeric value. Otherwise the installed version's entry is
                    ' written and the property falls back to Auto.
                    If dico.ContainsKey(_Emulation.ToString) AndAlso TheSingleBrowser.Version.Major >= CInt(_Emulation) Then
                        ieKeyValue.SetValue(String.Format("{0}.exe", ThisProcess.ProcessName), dico(_Emulation.ToString), Microsoft.Win32.RegistryValueKind.DWord)
                    Else
                        ieKeyValue.SetValue(String.Format("{0}.exe", ThisProcess.ProcessName), dico(vIE), Microsoft.Win32.RegistryValueKind.DWord)
                        _Emulation = emul.Auto
                    End If

                End If

            End If


        Catch ex As Exception
            Throw ex

        Finally
            ' The key is closed on every path, including when an exception is rethrown.
            If Not ieKeyValue Is Nothing Then ieKeyValue.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Empty HTML is ignored. In style 0 the single browser takes the HTML directly; otherwise the
    ''' target tab comes from MasterTabHtml, a search or a new tab, and the HTML is recorded in that
    ''' tab's entry for back and forward.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Property DocumentText As String
        Set(ByVal Value As String)

            If Not String.IsNullOrEmpty(Value) Then
                If _ShowStyle = 0 Then
                    TheSingleBrowser.DocumentText = Value
                Else
                    tb_Url.Enabled = False

                    ' First search: the first tab with no entry or, when no current browser
                    ' exists, tab 0.
                    If MasterTabHtml = -1 Then
                        For i As Integer = 0 To tabControl_webBrowsers.TabPages.Count - 1
                            If Not TabInfoList.ContainsKey(i) Then
                                MasterTabHtml = i
                                Exit For
                            ElseIf CurrentBrowser Is Nothing Then
                                MasterTabHtml = i
                                Exit For
                            End If
                        Next

                    End If

                    ' Second search: the first tab whose entry is marked as HTML.
                    If MasterTabHtml = -1 Then

                        For i As Integer = 0 To tabControl_webBrowsers.TabPages.Count - 1
                            If TabInfoList.ContainsKey(i) Then
                                If TabInfoList(i).IsHTML Then
                                    MasterTabHtml = i
                                    Exit For
                                End If

                            End If
                        Next

                    End If

                    If tabControl_webBrowsers.TabCount >= _MaxTab Then
                        bt_chxNewTab.BackColor = MultiTabBackColor
                        _JavaNewTab = False
                    End If

                    ' The new tab is built here directly rather than through MakeNewTab, so
                    ' CurrentBrowser keeps pointing at the address browser; the new tab becomes
                    ' MasterTabHtml.
                    If _JavaNewTab Or MasterTabHtml = -1 Then

                        Dim newTabPage As System.Windows.Forms.TabPage =
                            New System.Windows.Forms.TabPage("New tab")

                        tb_Url.Text = ""
                        _Url = tb_Url.Text
                        tabControl_webBrowsers.TabPages.Add(newTabPage)
                        Dim newWebBrowser As ExtendedWebBrowser = New ExtendedWebBrowser

                        newWebBrowser.Parent = newTabPage
                        newWebBrowser.Dock = DockStyle.Fill
                        newWebBrowser.DocumentText = Value
                        tabControl_webBrowsers.SelectedTab = newTabPage
                        MasterTabHtml = tabControl_webBrowsers.SelectedIndex

                        Dim TabInfo As TabType = New TabType
                        TabInfo.AddHtmlToBackList(Value)
                        TabInfoList.Add(MasterTabHtml, TabInfo)
                        AddHandler newWebBrowser.DocumentCompleted, AddressOf TheBrowser_DocumentCompleted

                    Else
                        ' Otherwise the master tab is selected and its browser gets the HTML. The
                        ' entry is created if missing before the HTML is pushed onto its back
                        ' list.
                        tabControl_webBrowsers.SelectTab(MasterTabHtml)
                        For Each ctrl As Object In tabControl_webBrowsers.SelectedTab.Controls
                            If TypeOf ctrl Is ExtendedWebBrowser Then
                                ctrl.DocumentText = Value
                                Exit For
                            End If
                        Next

                        If Not TabInfoList.ContainsKey(MasterTabHtml) Then
                            TabInfoList.Add(MasterTabHtml, New TabType)
                        End If

                        TabInfoList(MasterTabHtml).AddHtmlToBackList(Value)

                    End If

                End If
            End If

        End Set
        Get
            ' Reads from CurrentBrowser, which can differ from the tab that last received HTML.
            If CurrentBrowser Is Nothing Then
                Return String.Empty
            End If
            Return CurrentBrowser.DocumentText
        End Get
    End Property


    ''' <summary>
    ''' Action Dans le même onglet ou dans un nouvel onglet.
    ''' </summary>
    ''' <param name="Html">Html To Show</param>
    ''' <param name="NewTab">-1 => Last, 0 => Current Tab, 1 to MaxNumbericOfTab => font to MaxNumbericOfTab, >MaxNumbericOfTab Last-1, </param>
    ''' <remarks></remarks>
    Public Function SetDocumentHtml(ByVal Html As String, Optional NewTab As Integer = 0) As Integer
        ' _JavaNewTab is overridden for this call only and restored at the end, so the caller's
        ' multi-tab setting is unchanged. -1 forces a new tab, 0 follows the current mode, and n
        ' from 1 up writes into tab n when it exists; a larger n opens a new tab.
        Dim savedJavaNewTab As Boolean = _JavaNewTab

        Select Case NewTab
            Case -1
                _JavaNewTab = True
                DocumentText = Html
            Case 0
                DocumentText = Html

            Case Else
                _JavaNewTab = False

                If tabControl_webBrowsers.TabCount >= NewTab Then
                    ' If the target tab holds the current browser, CurrentBrowser is cleared, so a
                    ' later Url call chooses its tab again instead of navigating the browser that
                    ' now shows HTML.
                    If CurrentBrowser IsNot Nothing Then
                        Dim tmpTabPage As System.Windows.Forms.TabPage

                        tmpTabPage = TryCast(CurrentBrowser.Parent, System.Windows.Forms.TabPage)

                        If tabControl_webBrowsers.TabPages(NewTab - 1).Equals(tmpTabPage) Then
                            CurrentBrowser = Nothing
                        End If

                    End If

                    ' Points MasterTabHtml at the zero-based target, so DocumentText writes there;
                    ' for example, NewTab 3 sets it to 2.
                    MasterTabHtml = NewTab - 1

                    DocumentText = Html
                Else
                    ' Tab n does not exist, so the call is retried as -1, which opens a new tab.
                    SetDocumentHtml(Html, -1)
                End If

        End Select

        _JavaNewTab = savedJavaNewTab

        ' Returns the one-based number of the tab selected after the call.
        Return tabControl_webBrowsers.SelectedIndex + 1

    End Function

    ''' <summary>
    ''' Action Dans le même onglet ou dans un nouvel onglet.
    ''' </summary>
    ''' <param name="url">Url To Show</param>
    ''' <param name="NewTab">-1 => Last, 0 => Current Tab, 1 to MaxNumbericOfTab => font to MaxNumbericOfTab, >MaxNumbericOfTab Last-1, </param>
    ''' <remarks></remarks>
    Public Function SetUrl(ByVal url As String, Optional NewTab As Integer = 0) As Integer
        ' Same numbering as SetDocumentHtml, but for addresses. For an existing tab n,
        ' MasterTabHtml is cleared, the tab's entry is created or reset (AddUrlToBackList, then
        ' ClearHistory), and its browser becomes current before Url navigates.
        Dim savedJavaNewTab As Boolean = _JavaNewTab

        Select Case NewTab
            Case -1
                _JavaNewTab = True
                Me.Url = url
            Case 0
                Me.Url = url

            Case Else
                _JavaNewTab = False
                If tabControl_webBrowsers.TabCount >= NewTab Then
                    MasterTabHtml = -1

                    If Not TabInfoList.ContainsKey(NewTab - 1) Then
                        Dim TabInfo As TabType = New TabType
                        TabInfo.AddUrlToBackList()
                        TabInfoList.Add(NewTab - 1, TabInfo)
                    Else
                        TabInfoList(NewTab - 1).AddUrlToBackList()
                        TabInfoList(NewTab - 1).ClearHistory()

                    End If

                    ' With CurrentBrowser set and multi-tab mode off, the Url setter navigates
                    ' this browser without choosing another tab.
                    GetBrowserInTab(tabControl_webBrowsers.TabPages(NewTab - 1), CurrentBrowser)
                    Me.Url = url
                Else
                    SetUrl(url, -1)
                End If

        End Select

        _JavaNewTab = savedJavaNewTab

        Return tabControl_webBrowsers.SelectedIndex + 1

    End Function


    ''' <summary>
    ''' Renvoi TRUE si le positionnement c'est passé, FALSE si pas de résultat.
    ''' </summary>
    ''' <param name="tab">C'est le numéro de l'onglet</param>
    ''' <param name="visible">Masquer ou afficher l'onglet</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TabVisible(tab As Integer, visible As Boolean) As Boolean

        ' Style 0 shows no tabs, so it returns False. Numbers below 1 are treated as 1, and
        ' numbers above TabCount return False.
        If _ShowStyle = 0 Then
            Return False
        End If


        If tab < 1 Then tab = 1


        If tab <= tabControl_webBrowsers.TabCount Then
            If visible Then
                tabControl_webBrowsers.TabPages(tab - 1).Show()
            Else
                tabControl_webBrowsers.TabPages(tab - 1).Hide()
            End If

            Return True
        End If

        Return False

    End Function
    ''' <summary>
    ''' Renvoi TRUE si le positionnement c'est passé, FALSE si pas de résultat.
    ''' </summary>
    ''' <param name="tab">C'est le numéro de l'onglet</param>
    ''' <param name="caption">Texte à Afficher</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TabCaption(tab As Integer, caption As String) As Boolean
        ' Uses the same numbering as TabVisible, and an empty caption returns False with no
        ' change. The caption is also stored as the tab's title, so DocumentCompleted keeps
        ' showing it instead of the page title.
        If _ShowStyle = 0 Then
            Return False
        End If

        If tab < 1 Then tab = 1


        If tab <= tabControl_webBrowsers.TabCount Then
            If String.IsNullOrEmpty(caption) Then Return False

            tabControl_webBrowsers.TabPages(tab - 1).Text = caption
            If TabInfoList.ContainsKey(tab - 1) Then
                TabInfoList(tab - 1).TabTitle = caption
            End If

            Return True
        End If

        Return False

    End Function

#Region "Register"
    ''' <summary>
    ''' Called during COM registration with the class's registry path. The HKEY_CLASSES_ROOT prefix
    ''' is stripped so the rest opens under Registry.ClassesRoot; a Control subkey marks the class
    ''' as an ActiveX control, and CodeBase under InprocServer32 records where the assembly is.
    ''' </summary>
    <ComRegisterFunctionAttribute()> Public Shared Sub RegisterClass(ByVal key As String)
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(key)
        sb.Replace("HKEY_CLASSES_ROOT\", "")
        ' ne marche pas sur les vieux sys
        ' Open the key writable, since we want to write to it.
        Dim k As RegistryKey = Registry.ClassesRoot.OpenSubKey(sb.ToString(), True)
        ' le clé control pour activex
        Dim ctrl As RegistryKey = k.CreateSubKey("Control")
        ctrl.Close()
        Dim inprocServer32 As RegistryKey = k.OpenSubKey("InprocServer32", True)
        inprocServer32.SetValue("CodeBase", System.Reflection.Assembly.GetExecutingAssembly().CodeBase())
        inprocServer32.Close()
        k.Close()
        MessageBox.Show("Registered")
    End Sub

    ''' <summary>
    ''' Undoes RegisterClass. Passing False to DeleteSubKey and DeleteValue keeps a missing entry
    ''' from raising an error.
    ''' </summary>
    <ComUnregisterFunctionAttribute()> Public Shared Sub UnregisterClass(ByVal key As String)
        ' Open CLSID\\{guid} for write access 
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(key)
        sb.Replace("HKEY_CLASSES_ROOT\", "")
        Dim k As RegistryKey = Registry.ClassesRoot.OpenSubKey(sb.ToString(), True)
        k.DeleteSubKey("Control", False)
        ' Open the 'InProcServer32' sub key. 
        Dim inprocServer32 As RegistryKey = k.OpenSubKey("InprocServer32", True)
        ' Delete the CodeBase value. 
        inprocServer32.DeleteValue("CodeBase", False)
        inprocServer32.Close()
        ' Close the key. 
        k.Close()
        MessageBox.Show("UnRegistered")
    End Sub
#End Region

    ''' <summary>
    ''' Resizes the whole control; any exception becomes False, with the message in BigRetMsg.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Function ReTaille(width As Integer, height As Integer, ByRef BigRetMsg As String) As Boolean
        Try
            Me.Size = New System.Drawing.Size(width, height)
            Return True
        Catch ex As Exception
            BigRetMsg = String.Format("Err Retaille : {0}", ex.Message)
            Return False
        End Try

    End Function

#Region "PrintAndDebug"
    ''' <summary>
    ''' Affiche une boite de dialogue pour faire l'impression
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Print()

        ' In style 0, CurrentBrowser is the single browser set by ShowStyle; otherwise the
        ' selected tab's browser is used, whichever tab CurrentBrowser is in.
        If _ShowStyle = 0 Then
            CurrentBrowser.ShowPrintDialog()
        Else
            Dim TheBrowser As ExtendedWebBrowser = Nothing
            GetBrowserInTab(tabControl_webBrowsers.SelectedTab, TheBrowser)
            TheBrowser.ShowPrintDialog()
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Affiche une boite de dialogue avec l'aperçu d'impression.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PrintPreview()

        ' Chooses the browser the same way as Print.
        If _ShowStyle = 0 Then
            CurrentBrowser.ShowPrintPreviewDialog()
        Else
            Dim TheBrowser As ExtendedWebBrowser = Nothing
            GetBrowserInTab(tabControl_webBrowsers.SelectedTab, TheBrowser)
            TheBrowser.ShowPrintPreviewDialog()
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Masquer les erreurs javascript
    ''' </summary>
    ''' <param name="Show">Si True Affiche</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDebugState(Show As Boolean)

        ' Sets the flag and applies it to each tab's browser; the single browser keeps the value
        ' it got in the constructor.
        Select Case Show
            Case False
                _ShowErrorScript = False
            Case True
                _ShowErrorScript = True
            Case Else
                _ShowErrorScript = False
        End Select


        For Each t As System.Windows.Forms.TabPage In tabControl_webBrowsers.TabPages
            Dim TheBrowser As ExtendedWebBrowser = Nothing
            GetBrowserInTab(t, TheBrowser)
            TheBrowser.ScriptErrorsSuppressed = Not _ShowErrorScript
        Next

        Return Nothing
    End Function

#End Region

#Region "FonctionsInternes"

    ''' <summary>
    ''' Reloads by reassigning Url with isRefresh set, which skips AddConfiance but still checks
    ''' IsConfiance. HTML tabs have no address, so they return at once; when no address is known,
    ''' the browser's own current address is used.
    ''' </summary>
    Private Sub bt_Refresh_Click(sender As System.Object, e As System.EventArgs) Handles bt_Refresh.Click
        isRefresh = True

        If TabInfoList.ContainsKey(tabControl_webBrowsers.SelectedIndex) Then
            ' HTML tabs have no address to reload, so the mark is cleared again.
            If TabInfoList(tabControl_webBrowsers.SelectedIndex).IsHTML Then
                isRefresh = False
                Exit Sub
            End If
        End If

        Me.Cursor = Cursors.WaitCursor

        For Each ctrl As Object In tabControl_webBrowsers.SelectedTab.Controls
            If TypeOf ctrl Is ExtendedWebBrowser Then
                ' The Url getter returns _Url, which the address box keeps up to date, so the text
                ' typed in the box is what gets loaded.
                If Not String.IsNullOrEmpty(Url) Then
                    Url = _Url
                Else
                    If TabInfoList.ContainsKey(tabControl_webBrowsers.SelectedIndex) Then
                        CurrentBrowser = ctrl
                        If CurrentBrowser.Url Is Nothing Then
                            ' An empty assignment navigates nowhere, so the wait cursor is reset
                            ' here by hand.
                            Url = ""
                            Me.Cursor = Cursors.Default
                        Else
                            Url = CurrentBrowser.Url.AbsoluteUri
                        End If
                    Else
                        Url = ""
                        Me.Cursor = Cursors.Default
                    End If
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' The handlers are removed before being added, so repeated navigation in the same browser does
    ''' not stack duplicate Navigating and Navigated subscriptions; removing a handler that is not
    ''' attached does nothing.
    ''' </summary>
    Private Sub Browse()
        RemoveHandler CurrentBrowser.Navigating, AddressOf TheBrowser_Navigating_1
        RemoveHandler CurrentBrowser.Navigated, AddressOf TheBrowser_Navigated
        AddHandler CurrentBrowser.Navigating, AddressOf TheBrowser_Navigating_1
        AddHandler CurrentBrowser.Navigated, AddressOf TheBrowser_Navigated
        CurrentBrowser.Navigate(_Url)

    End Sub

    Private Sub BuildUrl(ByRef Str As String)
        If String.IsNullOrEmpty(Str) Then
            Exit Sub
        End If

        If Str.StartsWith("www.", StringComparison.CurrentCultureIgnoreCase) Then
            Str = String.Format("http://{0}", Str)
        End If
        If Not Str.StartsWith("http://", StringComparison.CurrentCultureIgnoreCase) And Not Str.StartsWith("https://", StringComparison.CurrentCultureIgnoreCase) Then
            Str = String.Format("http://{0}", Str)
        End If

    End Sub


    ''' <summary>
    ''' Sets TheBrowser to the first ExtendedWebBrowser child of the page and returns True; when
    ''' there is none, it returns False and leaves TheBrowser as it was.
    ''' </summary>
    Private Function GetBrowserInTab(ByVal TabParent As System.Windows.Forms.TabPage, ByRef TheBrowser As ExtendedWebBrowser) As Boolean
        For Each ctrl As Object In TabParent.Controls
            If TypeOf ctrl Is ExtendedWebBrowser Then
                TheBrowser = ctrl
                Return True
            End If
        Next

        Return False

    End Function

    Private Sub TheBrowser_NewWindow(sender As Object, e As System.ComponentModel.CancelEventArgs)

    End Sub

    ''' <summary>
    ''' Resets the cursor, captions the finished browser's parent tab and raises PageLoaded. A title
    ''' of 25 characters or more is cut to 21 characters plus "...", so a 30-character title shows
    ''' as 24 characters.
    ''' </summary>
    Private Sub TheBrowser_DocumentCompleted(sender As Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)

        Dim TheBrowser As ExtendedWebBrowser = sender
        Dim TheDoc As HtmlDocument = TheBrowser.Document
        Dim PageTitle As String = "Unknown Title"
        Me.Cursor = Cursors.Default

        If Not String.IsNullOrEmpty(TheDoc.Title) Then
            PageTitle = TheDoc.Title
            If PageTitle.Length >= 25 Then
                PageTitle = PageTitle.Substring(0, 21) & "..."
            End If

        End If


        ' A stored tab title takes priority over the page title. The lookup uses the selected tab,
        ' which need not be the tab whose browser finished loading.
        If TabInfoList.ContainsKey(tabControl_webBrowsers.SelectedIndex) Then
            If Not String.IsNullOrEmpty(TabInfoList(tabControl_webBrowsers.SelectedIndex).TabTitle) Then
                PageTitle = TabInfoList(tabControl_webBrowsers.SelectedIndex).TabTitle
            End If
        End If

        TheBrowser.Parent.Text = PageTitle

        RaiseEvent PageLoaded()

        ' Syncs the address box and CurrentBrowser with the selected tab.
        UpdateTbUrl()
    End Sub

    Private Sub tabControl_webBrowsers_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles tabControl_webBrowsers.SelectedIndexChanged
        UpdateTbUrl()
    End Sub

    ''' <summary>
    ''' Only a browser that already has an address is considered. For an address tab, the box is
    ''' enabled and filled with the original address string, and CurrentBrowser follows the tab; for
    ''' an HTML tab, the box is cleared and disabled and the tab becomes MasterTabHtml.
    ''' </summary>
    Private Sub UpdateTbUrl(Optional SetUrl As Boolean = True)
        If tabControl_webBrowsers.SelectedTab Is Nothing Then Exit Sub

        For Each ctrl As Object In tabControl_webBrowsers.SelectedTab.Controls
            If TypeOf ctrl Is ExtendedWebBrowser Then
                If Not ctrl.Url Is Nothing Then
                    If TabInfoList.ContainsKey(tabControl_webBrowsers.SelectedIndex) Then
                        If Not TabInfoList(tabControl_webBrowsers.SelectedIndex).IsHTML() Then
                            tb_Url.Enabled = True
                            tb_Url.Text = ctrl.Url.OriginalString
                            _Url = tb_Url.Text
                            GetBrowserInTab(tabControl_webBrowsers.SelectedTab, CurrentBrowser)

                        Else
                            MasterTabHtml = tabControl_webBrowsers.SelectedIndex
                            tb_Url.Enabled = False
                            tb_Url.Text = ""
                        End If

                    Else
                        tb_Url.Enabled = True
                        tb_Url.Text = ctrl.Url.OriginalString
                        _Url = tb_Url.Text
                        GetBrowserInTab(tabControl_webBrowsers.SelectedTab, CurrentBrowser)
                    End If


                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Enter goes through the refresh path, which loads the text in the address box.
    ''' </summary>
    Private Sub tb_Url_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tb_Url.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then

            bt_Refresh_Click(sender, New EventArgs)

        ElseIf e.KeyCode = Keys.Tab Then


        End If

    End Sub

    ''' <summary>
    ''' Keeps _Url equal to the box text after every change.
    ''' </summary>
    Private Sub tb_Url_TextChanged(sender As Object, e As System.EventArgs) Handles tb_Url.TextChanged
        _Url = tb_Url.Text
    End Sub

    ''' <summary>
    ''' Adds an empty address tab unless MaxTab is reached. MakeNewTab selects the new tab, so
    ''' SelectedIndex is the key for its entry.
    ''' </summary>
    Private Sub bt_add_Click(sender As System.Object, e As System.EventArgs) Handles bt_add.Click
        If tabControl_webBrowsers.TabCount >= _MaxTab Then Exit Sub

        tb_Url.Text = ""
        _Url = tb_Url.Text
        MakeNewTab()
        Dim TabInfo As TabType = New TabType
        TabInfo.AddUrlToBackList()
        TabInfoList.Add(tabControl_webBrowsers.SelectedIndex, TabInfo)
        tb_Url.Enabled = True

    End Sub


    ''' <summary>
    ''' Adds a tab holding a docked browser and makes it current and selected. SetDebugState runs
    ''' after the browser is parented, so its loop over all tabs reaches the new browser too.
    ''' Callers add the TabInfoList entry afterwards.
    ''' </summary>
    Public Sub MakeNewTab()

        Dim newTabPage As System.Windows.Forms.TabPage =
         New System.Windows.Forms.TabPage("New tab")

        tabControl_webBrowsers.TabPages.Add(newTabPage)

        Dim newWebBrowser As ExtendedWebBrowser = New ExtendedWebBrowser


        newWebBrowser.Parent = newTabPage
        newWebBrowser.Dock = DockStyle.Fill

        SetDebugState(_ShowErrorScript)

        CurrentBrowser = newWebBrowser
        ' Selecting the tab fires SelectedIndexChanged; the new browser has no address yet, so
        ' UpdateTbUrl leaves the box as the caller set it.
        tabControl_webBrowsers.SelectedTab = newTabPage

        AddHandler newWebBrowser.DocumentCompleted, AddressOf TheBrowser_DocumentCompleted
    End Sub


    Private Sub TheBrowser_Navigating(sender As Object, e As System.Windows.Forms.WebBrowserNavigatingEventArgs)

        Me.Cursor = Cursors.WaitCursor

    End Sub

    ''' <summary>
    ''' Hands the control's window handle and the given parent handle to APICall.SetParent; any
    ''' exception becomes False, with the message in BigRetMsg.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Function AttachParent(ByVal ParentHwd As Long, ByRef BigRetMsg As String) As Boolean
        Try
            APICall.SetParent(CType(Me.Handle, Long), ParentHwd)
            Return True
        Catch ex As Exception
            BigRetMsg = ex.Message
            Return False
        End Try

    End Function

    Private Sub WebBrowserNet_GotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus

    End Sub

    Private Sub WebBrowserNet_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub

    ''' <summary>
    ''' Entering the control reports it and moves focus to the address box.
    ''' </summary>
    Private Sub WebBrowserNet_Enter(sender As Object, e As System.EventArgs) Handles Me.Enter
        RaiseEvent FocusOnCtrl("WebBrowserNet")
        tb_Url.Focus()

    End Sub

    <System.Runtime.InteropServices.ComVisible(True)>
    Public Sub takeFocus(Optional ByVal FocusControl As String = "url")
        If Not FocusControl.Equals("browser", StringComparison.CurrentCultureIgnoreCase) Then
            tb_Url.Focus()
        End If
    End Sub


    Private Sub WebBrowserNet_Click(sender As Object, e As System.EventArgs) Handles Me.Click

    End Sub

    ''' <summary>
    ''' Validates the parent form and puts back the previous parent, ignoring any error, then
    ''' reports the address box and focuses the control itself.
    ''' </summary>
    Private Sub tb_Url_Enter(sender As Object, e As System.EventArgs) Handles tb_Url.Enter
        Try
            Dim oldParent As Control = Me.Parent

            Me.ParentForm.Validate(False)

            Me.Parent = oldParent
        Catch ex As Exception

        End Try

        RaiseEvent FocusOnCtrl("Url")
        Me.Focus()

    End Sub

    Private Sub bt_Refresh_Enter(sender As Object, e As System.EventArgs) Handles bt_Refresh.Enter
        RaiseEvent FocusOnCtrl("Refresh")
    End Sub


    Private Sub WebBrowserNet_TabIndexChanged(sender As Object, e As System.EventArgs) Handles Me.TabIndexChanged

    End Sub

    Private Sub tb_Url_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles tb_Url.KeyPress

        ' Replaces a typed tab character with a null character, so no tab ends up in the address.
        If e.KeyChar = ControlChars.Tab Then
            e.KeyChar = ControlChars.NullChar
        End If


    End Sub

    Private Sub bt_add_Enter(sender As Object, e As System.EventArgs) Handles bt_add.Enter
        RaiseEvent FocusOnCtrl("Add")
    End Sub

    Private Sub chx_JavaNewTab_Enter(sender As Object, e As System.EventArgs)
        RaiseEvent FocusOnCtrl("ChkNewTab")
    End Sub

    Private Sub TheBrowser_Navigated(sender As Object, e As System.Windows.Forms.WebBrowserNavigatedEventArgs)

    End Sub

    ''' <summary>
    ''' HTML tabs replay the previous HTML kept in their entry; other tabs use CurrentBrowser's own
    ''' history.
    ''' </summary>
    Private Sub bt_Back_Click(sender As System.Object, e As System.EventArgs) Handles bt_Back.Click

        If TabInfoList.ContainsKey(tabControl_webBrowsers.SelectedIndex) Then
            If TabInfoList(tabControl_webBrowsers.SelectedIndex).IsHTML Then

                For Each ctrl As Object In tabControl_webBrowsers.SelectedTab.Controls
                    If TypeOf ctrl Is ExtendedWebBrowser Then
                        ctrl.DocumentText = TabInfoList(tabControl_webBrowsers.SelectedIndex).GetBackHtml
                        Exit For
                    End If
                Next
            Else
                If Not CurrentBrowser Is Nothing Then
                    CurrentBrowser.GoBack()
                End If
            End If
        Else
            If Not CurrentBrowser Is Nothing Then
                CurrentBrowser.GoBack()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Works like bt_Back_Click, using the forward HTML and GoForward.
    ''' </summary>
    Private Sub bt_Forward_Click(sender As System.Object, e As System.EventArgs) Handles bt_Forward.Click

        If TabInfoList.ContainsKey(tabControl_webBrowsers.SelectedIndex) Then
            If TabInfoList(tabControl_webBrowsers.SelectedIndex).IsHTML Then

                For Each ctrl As Object In tabControl_webBrowsers.SelectedTab.Controls
                    If TypeOf ctrl Is ExtendedWebBrowser Then
                        ctrl.DocumentText = TabInfoList(tabControl_webBrowsers.SelectedIndex).GetForwardHtml
                        Exit For
                    End If
                Next
            Else
                If Not CurrentBrowser Is Nothing Then
                    CurrentBrowser.GoForward()
                End If
            End If
        Else
            If Not CurrentBrowser Is Nothing Then
                CurrentBrowser.GoForward()
            End If
        End If
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs)
        MessageBox.Show(String.Format("{0}", _JavaNewTab))
    End Sub

    ''' <summary>
    ''' Removes the selected tab unless it is the only one. TabInfoList keys and MasterTabHtml are
    ''' kept aligned with the remaining positions, and a new CurrentBrowser is chosen if the old one
    ''' was in the removed tab.
    ''' </summary>
    Private Sub bt_DeleteTab_Click(sender As System.Object, e As System.EventArgs) Handles bt_DeleteTab.Click

        If tabControl_webBrowsers.TabPages.Count <= 1 Then Exit Sub

        Dim CurrentBrowserIndex As Integer = -1
        ' On récupéres l'index du browser courant.
        If Not CurrentBrowser Is Nothing Then
            ' Finds the position of the tab holding CurrentBrowser before anything is removed.
            Dim TheParent As TabPage = CurrentBrowser.Parent
            For i As Integer = 0 To tabControl_webBrowsers.TabPages.Count - 1
                If tabControl_webBrowsers.TabPages(i).Equals(TheParent) Then
                    CurrentBrowserIndex = i
                    Exit For
                End If
            Next


        End If

        Dim Index As Integer = tabControl_webBrowsers.SelectedIndex
        If TabInfoList.ContainsKey(Index) Then
            ' Removing the HTML tab clears the master, so the next DocumentText searches again.
            If TabInfoList(Index).IsHTML Then
                MasterTabHtml = -1
            End If
        End If

        TabInfoList.Remove(Index)

        ' Shifts the entries above the removed index down by one. With keys 0 to 3 and index 1,
        ' Count is 3 after the removal, so i runs from 1 to 2, moving key 2 to 1 and then key 3 to
        ' 2.
        For i As Integer = Index To TabInfoList.Count - 1
            TabInfoList.Add(i, TabInfoList(i + 1))
            TabInfoList.Remove(i + 1)
        Next
        ' A master tab after the removed one moves down with it.
        If MasterTabHtml > Index Then MasterTabHtml -= 1


        tabControl_webBrowsers.TabPages.Remove(tabControl_webBrowsers.SelectedTab)

        ' Keeps the same position selected, or selects the new last tab when the last one was
        ' removed.
        If Index <= tabControl_webBrowsers.TabPages.Count - 1 Then
            tabControl_webBrowsers.SelectedIndex = Index
        Else
            tabControl_webBrowsers.SelectedIndex = tabControl_webBrowsers.TabPages.Count - 1
        End If
        ' on sélectionne le premier browser pas HTML
        Dim firstBrowser As Boolean = False
        If Not CurrentBrowser Is Nothing Then
            If Index = CurrentBrowserIndex Then


                ' When the removed tab held CurrentBrowser, the loop walks from the selected
                ' position down to index 1 and looks for a tab not marked HTML; it takes that
                ' tab's first child if it is a browser. If none is found, CurrentBrowser becomes
                ' Nothing.
                For y As Integer = Min(Index, tabControl_webBrowsers.TabPages.Count - 1) To 1 Step -1

                    If Not TabInfoList(y).IsHTML() Then
                        For Each ctrl As Object In tabControl_webBrowsers.TabPages.Item(y).Controls
                            If TypeOf ctrl Is ExtendedWebBrowser Then
                                CurrentBrowser = ctrl
                                firstBrowser = True

                            End If
                            Exit For
                        Next
                    End If

                    If firstBrowser Then
                        Exit For
                    End If
                Next

                If Not firstBrowser Then
                    CurrentBrowser = Nothing

                End If


            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the smaller value, or v2 when they are equal.
    ''' </summary>
    Public Function Min(ByVal v1 As Integer, v2 As Integer) As Integer
        If v1 < v2 Then
            Return v1
        Else
            Return v2
        End If
    End Function

    ''' <summary>
    ''' Attached by Browse, so it also covers links followed inside a page. It cancels any
    ''' navigation whose address fails IsConfiance, raises InvalidSiteConfiance with the message and
    ''' resets the cursor.
    ''' </summary>
    Private Sub TheBrowser_Navigating_1(sender As System.Object, e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        Dim BigRetMsg As String = ""
        If Not siteConfiance.IsConfiance(e.Url.AbsoluteUri, BigRetMsg, AddressOf BuildUrl) Then
            RaiseEvent InvalidSiteConfiance(BigRetMsg)
            Me.Cursor = Cursors.Default
            e.Cancel = True
        End If
    End Sub



    ''' <summary>
    ''' Ajout un site à la liste des sites de confiance.
    ''' </summary>
    ''' <param name="siteUrl">Site à confiance</param>
    ''' <param name="BigRetMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddSiteConfiance(ByVal siteUrl As String, ByRef BigRetMsg As String) As Boolean
        ' BigRetMsg is written only on failure; on success it keeps its incoming value.
        Dim RetMsg As String = ""

        If siteConfiance.AddConfiance(siteUrl, RetMsg, AddressOf BuildUrl) Then
            Return True
        Else
            BigRetMsg = RetMsg
            Return False
        End If

    End Function


#End Region


    ''' <summary>
    ''' The colour shows the new state: a False flag turns the button light blue as it becomes True,
    ''' and a True flag restores the saved colour.
    ''' </summary>
    Private Sub bt_chxNewTab_Click(sender As System.Object, e As System.EventArgs) Handles bt_chxNewTab.Click
        If Not _JavaNewTab Then
            CType(sender, Button).BackColor = System.Drawing.Color.FromArgb(171, 231, 255)
        Else
            CType(sender, Button).BackColor = MultiTabBackColor
        End If
        tb_Url.Focus()
        _JavaNewTab = Not _JavaNewTab
    End Sub


    ''' <summary>
    ''' Shows the settings dialog with the site list, the error flag and MaxTab. After the dialog
    ''' closes, the checkbox is applied through SetDebugState and the tab limit is read back.
    ''' </summary>
    Private Sub bt_Param_Click(sender As System.Object, e As System.EventArgs) Handles bt_Param.Click
        Using formParam As New ParamWebBrowser
            formParam.tb_SiteList.Text = siteConfiance.GetConfianceString
            formParam.chk_ShowError.Checked = _ShowErrorScript
            formParam.tb_MaxTab.Text = String.Format("{0}", _MaxTab)
            formParam.ShowDialog()

            SetDebugState(formParam.chk_ShowError.Checked)
            Dim previousMaxTab As Integer = _MaxTab

            ' On failure TryParse writes 0 into _MaxTab, so the previous limit is put back; any
            ' valid integer is taken as it is.
            If Integer.TryParse(formParam.tb_MaxTab.Text, _MaxTab) = False Then
                _MaxTab = previousMaxTab
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Shows the ScriptErrorsSuppressed flag of tab number index; numbers below 1 count as 1, and
    ''' numbers past TabCount do nothing.
    ''' </summary>
    Public Sub TestShowErrorScript(index As Integer)
        Dim TheBrowser As ExtendedWebBrowser = Nothing
        If index < 1 Then index = 1
        If index <= tabControl_webBrowsers.TabCount Then

            If GetBrowserInTab(tabControl_webBrowsers.TabPages(index - 1), TheBrowser) Then

                MessageBox.Show(String.Format("{0}", TheBrowser.ScriptErrorsSuppressed))
            End If
        End If

    End Sub
End Class

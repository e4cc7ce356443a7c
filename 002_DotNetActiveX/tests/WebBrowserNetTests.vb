''' <summary>
''' Checks that a new control has one tab and its button images, and that a loaded page's title
''' becomes the tab caption.
''' </summary>
Public Class WebBrowserNetTests
    <Fact>
    Public Sub NewControlHasOneTabAndItsButtonImages()
        Using host As New Host
            Assert.Equal(1, host.Control.TabCount)
            Assert.IsType(Of System.Drawing.Bitmap)(host.Find(Of Button)("bt_Param").BackgroundImage)
        End Using
    End Sub

    <Fact>
    Public Sub UrlOpensThePageAndShowsItsTitleAsCaption()
        Using host As New Host
            ' A title longer than the caption allows is expected to be cut short and end in "...".
            Assert.True(host.Load(Sub() host.Control.Url = Host.Root & "A page whose title is long"))
            Assert.Equal("A page whose title is...", host.Tabs.SelectedTab.Text)
            Assert.Equal("http://" & Host.Root & "A page whose title is long", host.Find(Of TextBox)("tb_Url").Text)
        End Using
    End Sub
End Class

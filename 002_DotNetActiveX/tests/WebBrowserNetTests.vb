Public Class WebBrowserNetTests
    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return parent.Controls.Find(name, True)(0)
    End Function

    <Fact>
    Public Sub NewControlHasOneTabAndItsButtonImages()
        Using control As New WebBrowserNet
            Assert.Equal(1, control.TabCount)
            Assert.IsType(Of System.Drawing.Bitmap)(Find(Of Button)(control, "bt_Param").BackgroundImage)
        End Using
    End Sub
End Class

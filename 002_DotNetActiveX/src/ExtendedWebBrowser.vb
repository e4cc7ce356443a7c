''' <summary>
''' The browser that WebBrowserNet puts in its tabs and single view; it adds nothing to WebBrowser.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ExtendedWebBrowser
    Inherits System.Windows.Forms.WebBrowser
End Class

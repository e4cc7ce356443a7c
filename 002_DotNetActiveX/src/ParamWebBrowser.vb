''' <summary>
''' Designer-built dialog with no logic here; callers in this assembly read and set its Friend
''' controls.
''' </summary>
Public Class ParamWebBrowser

End Class

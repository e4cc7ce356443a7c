''' <summary>
''' Windows API declarations used by WebBrowserNet.
''' </summary>
Friend Class APICall
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Long, ByVal hWndNewParent As Long) As Long
End Class

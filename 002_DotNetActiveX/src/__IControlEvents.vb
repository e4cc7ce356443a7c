Imports System.Runtime.InteropServices
''' <summary>
''' Dispatch interface through which COM hosts receive the events of WebBrowserNet.
''' </summary>
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface __IControlEvents
    <DispId(1)> Sub FocusOnCtrl(ByVal sender As String)
    <DispId(2)> Sub PageLoaded()
    <DispId(3)> Sub InvalidSiteConfiance(ByVal msg As String)
End Interface

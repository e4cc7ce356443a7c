' Stand-in for the browser engine (the renderer), which these machines lack. Mono's WinForms
' WebBrowser creates Mono.WebKit.WebBrowser when MONO_BROWSER_ENGINE=webkit and this assembly lies
' beside the program. It draws nothing: it loads http(s) and file addresses with WebClient, keeps
' the current document's HTML, address and title and a back/forward list of addresses, and raises
' the load events on the UI thread. Its version, 11.0.0.0, is the Internet Explorer version it
' stands in for.
' Visual Basic cannot declare IWebBrowser's CreateNewWindow event (its delegate returns a value),
' so the class is created as a proxy: one RealProxy answers IWebBrowser, IDocument, IElement and
' INavigation by member name, and every member that no caller uses returns its type's default.
Imports System.Net
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.WebBrowser
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit
    <Engine.Creator>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    Friend Class Engine
        Inherits RealProxy
        Implements IRemotingTypeInfo

        Private Html As String = ""
        Private Address As String
        Private ReadOnly History As New List(Of String)
        Private Position As Integer = -1
        Private ReadOnly Handlers As New Dictionary(Of String, [Delegate])

        <AttributeUsage(AttributeTargets.Class)>
        Friend Class CreatorAttribute
            Inherits ProxyAttribute
            Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
                Return New Engine().GetTransparentProxy()
            End Function
        End Class

        Public Sub New()
            MyBase.New(GetType(WebBrowser))
        End Sub

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

        Public Function CanCastTo(type As Type, o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return type.IsAssignableFrom(GetType(WebBrowser)) OrElse {GetType(IWebBrowser), GetType(IDocument), GetType(IElement), GetType(INavigation)}.Any(Function(t) type.IsAssignableFrom(t))
        End Function

        ' Loads url, or shows html at url when html is given. The page is fetched off the UI thread
        ' and the load events are raised on it once the caller has returned.
        Private Sub Open(url As String, html As String)
            Dim context As SynchronizationContext = If(SynchronizationContext.Current, New SynchronizationContext)
            ThreadPool.QueueUserWorkItem(Sub(state)
                                             Dim text As String = If(html, Fetch(url))
                                             context.Post(Sub(posted) Show(url, text), Nothing)
                                         End Sub)
        End Sub

        Private Shared Function Fetch(url As String) As String
            Try
                Using client As New WebClient With {.Encoding = System.Text.Encoding.UTF8}
                    Return client.DownloadString(url)
                End Using
            Catch ex As System.Exception
                Return String.Format("<html><head><title>{0}</title></head><body>{0}</body></html>", WebUtility.HtmlEncode(ex.Message))
            End Try
        End Function

        Private Sub Show(url As String, text As String)
            Raise("LoadStarted", New LoadStartedEventArgs(url, ""))
            Html = text
            Address = url
            Raise("LoadCommited", New LoadCommitedEventArgs(url))
            Raise("LoadFinished", New LoadFinishedEventArgs(url))
        End Sub

        Private Sub Raise(name As String, e As EventArgs)
            Dim handler As [Delegate] = Nothing
            If Handlers.TryGetValue(name, handler) AndAlso handler IsNot Nothing Then handler.DynamicInvoke(GetTransparentProxy(), e)
        End Sub

        Private Sub Visit(url As String)
            History.RemoveRange(Position + 1, History.Count - Position - 1)
            History.Add(url)
            Position = History.Count - 1
            Open(url, Nothing)
        End Sub

        Private Function Move(steps As Integer) As Boolean
            If Position + steps < 0 OrElse Position + steps >= History.Count Then Return False
            Position += steps
            Open(History(Position), Nothing)
            Return True
        End Function

        ' The members that Mono's WebBrowser calls.
        Private Function Answer(name As String, args As Object()) As Object
            Select Case name
                Case "Load", "get_Initialized"
                    Return True
                Case "get_Document", "get_DocumentElement", "get_Navigation"
                    Return GetTransparentProxy()
                Case "Equals"
                    Return args(0) Is GetTransparentProxy()
                Case "get_Title"
                    Dim title As Match = Regex.Match(Html, "<title[^>]*>(.*?)</title>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    Return If(title.Success, WebUtility.HtmlDecode(title.Groups(1).Value.Trim()), "")
                Case "get_Url"
                    Return Address
                Case "get_OuterHTML"
                    Return Html
                Case "set_OuterHTML"
                    Open("about:blank", args(0))
                Case "Go"
                    If TypeOf args(0) Is String Then Visit(args(0))
                Case "Back"
                    Return Move(-1)
                Case "Forward"
                    Return Move(1)
                Case "get_CanGoBack"
                    Return Position > 0
                Case "get_CanGoForward"
                    Return Position < History.Count - 1
            End Select
            If name.StartsWith("add_") OrElse name.StartsWith("remove_") Then
                Dim key As String = name.Substring(name.IndexOf("_") + 1)
                Dim current As [Delegate] = Nothing
                Handlers.TryGetValue(key, current)
                Handlers(key) = If(name.StartsWith("add_"), [Delegate].Combine(current, args(0)), [Delegate].Remove(current, args(0)))
                ' Mono's WebBrowser would call Shutdown from its finalizer at exit, where a call
                ' through this proxy cannot be made; the stand-in holds nothing to free.
                If key = "LoadStarted" Then GC.SuppressFinalize(args(0).Target)
            End If
            Return Nothing
        End Function

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            ' The class's own constructor has nothing to do. Mono's construction call does not name
            ' its method, so the reply is built from a call that does.
            If TypeOf msg Is IConstructionCallMessage Then
                Return New ConstructionResponse(Nothing, New MethodCall({New Header("__TypeName", GetType(WebBrowser).AssemblyQualifiedName),
                    New Header("__MethodName", ".ctor"), New Header("__MethodSignature", Type.EmptyTypes), New Header("__Args", New Object() {})}))
            End If
            Dim callMessage As IMethodCallMessage = msg
            Dim result As Object = Answer(callMessage.MethodName, callMessage.Args)
            Dim returnType As Type = CType(callMessage.MethodBase, Reflection.MethodInfo).ReturnType
            If result Is Nothing AndAlso returnType.IsValueType AndAlso returnType IsNot GetType(Void) Then result = Activator.CreateInstance(returnType)
            Return New ReturnMessage(result, Nothing, 0, callMessage.LogicalCallContext, callMessage)
        End Function
    End Class
End Namespace

' Holds per-tab state: a title, whether the tab shows HTML, and a history of HTML strings keyed by
' integer id, with CurrentBackId as the cursor. AddHtmlToBackList stores a page under the next id
' and moves the cursor to it. GetBackHtml and GetForwardHtml step the cursor and clamp it between
' 0 and the last id added.
Imports System.Runtime.InteropServices
<ComVisible(False)> _
Public Class TabType
    Public Sub New()
        _BackList = New Collections.Generic.Dictionary(Of Integer, String)
    End Sub
    ''' <summary>
    ''' Highest id handed out by AddHtmlToBackList; it is the upper bound for forward navigation.
    ''' </summary>
    Private MaxId As Integer
    Private _IsHTML As Boolean
    Public Property IsHTML() As Boolean
        Get
            Return _IsHTML
        End Get
        Set(value As Boolean)
            _IsHTML = value
        End Set
    End Property
    Private _TabTitle As String
    Public Property TabTitle() As String
        Get
            Return _TabTitle
        End Get
        Set(value As String)
            _TabTitle = value
        End Set
    End Property
    Private _CurrentBackId As Integer
    Public Property CurrentBackId() As Integer
        Get
            Return _CurrentBackId
        End Get
        Set(value As Integer)
            _CurrentBackId = value
        End Set
    End Property
    Private _BackList As Dictionary(Of Integer, String)
    Public Property BackList() As Dictionary(Of Integer, String)
        Get
            Return _BackList
        End Get
        Set(value As Dictionary(Of Integer, String))
            _BackList = value
        End Set
    End Property

    ''' <summary>
    ''' Ids grow from the current maximum, not from the cursor. For example, with keys 0, 1 and 2
    ''' and the cursor at 1, the new page gets id 3 and later entries are kept.
    ''' </summary>
    Public Function AddHtmlToBackList(TheHtml As String) As Integer
        If BackList.Keys.Count = 0 Then
            _CurrentBackId = 0
        Else
            _CurrentBackId = BackList.Keys.Max + 1
        End If
        MaxId = _CurrentBackId
        BackList.Add(CurrentBackId, TheHtml)
        _IsHTML = True
        Return CurrentBackId
    End Function
    ''' <summary>
    ''' Only marks the tab as non-HTML; no URL is stored, and the result is always 0.
    ''' </summary>
    Public Function AddUrlToBackList() As Integer
        _IsHTML = False
        Return 0
    End Function

    ''' <summary>
    ''' From cursor 0 it stays at 0 and returns entry 0 again; Item throws KeyNotFoundException when
    ''' that id is absent, such as on an empty history.
    ''' </summary>
    Public Function GetBackHtml() As String
        _CurrentBackId -= 1
        If _CurrentBackId < 0 Then
            _CurrentBackId = 0
        End If
        Return BackList.Item(_CurrentBackId)
    End Function

    Public Function GetForwardHtml() As String
        _CurrentBackId += 1
        If _CurrentBackId > MaxId Then
            _CurrentBackId = MaxId
        End If
        Return BackList.Item(_CurrentBackId)
    End Function
    ''' <summary>
    ''' Returns how many entries were removed.
    ''' </summary>
    Public Function ClearHistory() As Integer
        Dim KeysCount As Integer = _BackList.Count
        _BackList.Clear()
        Return KeysCount
    End Function
End Class

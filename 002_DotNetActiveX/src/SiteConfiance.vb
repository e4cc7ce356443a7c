' Keeps an allow list of host names in a plain-text file, one per line, whose path is set through
' the constructor or SetFileName. A path that does not exist is stored as an empty string.
' IsConfiance checks a URL's host against the file's lines, and AddConfiance appends a host that
' is not yet listed. Both first pass the URL through a caller-supplied ConvertToUrl delegate, then
' parse it with System.Uri. Failures are reported through the ByRef BigRetMsg string and a False
' result instead of exceptions.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Linq
Imports System.Collections.Generic
<ComVisibleAttribute(False)> _
Public Class SiteConfiance
    Sub New()

    End Sub
    ''' <summary>
    ''' The path is kept only if the file exists now; otherwise it is stored as empty, which makes
    ''' IsConfiance accept every URL.
    ''' </summary>
    Sub New(fileName As String)
        If File.Exists(fileName) Then
            _FileName = fileName
        Else
            _FileName = ""
        End If
    End Sub
    Private _FileName As String

    ''' <summary>
    ''' Existence is re-checked on every call, so a file deleted after being set counts as missing.
    ''' </summary>
    Public Function IsFileNameFound() As Boolean
        If File.Exists(_FileName) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the whole file text, or an empty string when no path is set or the read throws.
    ''' </summary>
    Public Function GetConfianceString() As String
        If String.IsNullOrEmpty(_FileName) Then
            Return String.Empty
        End If
        If IsFileNameFound() = True Then
            Try
                Return File.ReadAllText(_FileName)
            Catch
                Return String.Empty
            End Try
        Else

        End If
    End Function
    ''' <summary>
    ''' Lets callers rewrite a raw string into a parseable URL before its host is taken.
    ''' </summary>
    Public Delegate Sub ConvertToUrl(ByRef value As String)
    Public Function IsConfiance(url As String, ByRef BigRetMsg As String, ByRef meth As ConvertToUrl) As Boolean
        Try
            ' With no path configured, whether from the parameterless constructor or a failed
            ' lookup, every URL passes.
            If String.IsNullOrEmpty(_FileName) Then
                Return True
            End If
            ' Because the delegate takes the value ByRef, it can replace url in place, so the Uri
            ' below parses the converted value; an unparseable result throws into the outer Catch.
            meth.Invoke(url)
            Dim siteUri As New System.Uri(url)
            If Not String.IsNullOrEmpty(url) Then
                If IsFileNameFound() = True Then
                    Try
                        Dim actualList As List(Of String) = File.ReadAllLines(_FileName).ToList
                        If actualList.Contains(siteUri.Host) Then
                            Return True
                        Else
                            BigRetMsg = String.Format("Domain {0} Not found On Confiance File.", siteUri.Host)
                            Return False
                        End If
                    Catch ex As Exception
                        BigRetMsg = ex.Message
                        Return False
                    End Try

                Else
                    BigRetMsg = "File Not Found"
                    Return False
                End If
            Else
                BigRetMsg = "Empty Confiance FileName"
                Return False
            End If
        Catch ex As Exception
            BigRetMsg = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The file must already exist, because nothing here creates it.
    ''' </summary>
    Public Function AddConfiance(url As String, ByRef BigRetMsg As String, ByRef meth As ConvertToUrl) As Boolean
        If Not String.IsNullOrEmpty(url) Then
            Try
                meth.Invoke(url)
                Dim siteUri As New System.Uri(url)
                Dim MyList As New List(Of String)
                MyList.Add(siteUri.Host)
                If IsFileNameFound() = True Then
                    Try
                        Dim actualList As List(Of String) = File.ReadAllLines(_FileName).ToList
                        If Not actualList.Contains(siteUri.Host) Then
                            ' AppendAllLines writes the host followed by a line break, which keeps
                            ' one host per line for ReadAllLines.
                            File.AppendAllLines(_FileName, MyList)
                        End If
                        ' Returns True both when the host was appended and when it was already
                        ' listed.
                        Return True
                    Catch ex As Exception
                        BigRetMsg = ex.Message
                        Return False
                    End Try

                Else
                    BigRetMsg = "File Not Found"
                    Return False
                End If

            Catch ex As Exception
                BigRetMsg = ex.Message
                Return False

            End Try
        Else
            BigRetMsg = "Empty Confiance FileName"
            Return False
        End If
    End Function

    ''' <summary>
    ''' On failure the path is cleared, which makes IsConfiance accept every URL until a valid file
    ''' is set.
    ''' </summary>
    Public Function SetFileName(fileName As String, ByRef BigRetMsg As String) As Boolean
        If File.Exists(fileName) Then
            _FileName = fileName
            Return True
        Else
            BigRetMsg = "File Not Found"
            _FileName = ""
            Return False
        End If

    End Function
End Class

' Stand-in for the browser engine behind WinForms' WebBrowser: Mono's WebBrowser has no engine here,
' so it never loads a page and stays busy. This control takes the framework's full name, which VB
' prefers in the program's own source, so the forms' WB get it. Navigate fetches the page from the
' server that DOWNLOAD_SERVER names, the URL's path and query appended, never from the URL's host,
' as URLDownloadToFile does; a page that can't be fetched is empty, as a browser's error page. The
' page is read with HtmlAgilityPack: no script runs and no form is submitted. It draws nothing.
Namespace Global.System.Windows.Forms
    Public Class WebBrowser
        Inherits Control

        Public ReadOnly Property IsBusy As Boolean
        Public ReadOnly Property ReadyState As WebBrowserReadyState = WebBrowserReadyState.Uninitialized
        Public ReadOnly Property DocumentText As String
        Public ReadOnly Property Document As Page

        ''' <summary>Loads the page; the navigation is over when this returns.</summary>
        Public Sub Navigate(url As String)
            Dim server = Environment.GetEnvironmentVariable("DOWNLOAD_SERVER")
            _DocumentText = ""
            If Not String.IsNullOrEmpty(server) Then
                Try
                    Using client As New Net.WebClient With {.Encoding = Global.System.Text.Encoding.UTF8}
                        _DocumentText = client.DownloadString(server & New Uri(url).PathAndQuery)
                    End Using
                Catch ex As Net.WebException
                End Try
            End If
            _Document = New Page(_DocumentText)
            _ReadyState = WebBrowserReadyState.Complete
        End Sub

        ''' <summary>The loaded page.</summary>
        Public Class Page
            Private ReadOnly Html As New HtmlAgilityPack.HtmlDocument()

            Public Sub New(text As String)
                Html.LoadHtml(text)
            End Sub

            ''' <summary>Nothing where no element has that id.</summary>
            Public Function GetElementById(id As String) As Element
                Dim node = Html.GetElementbyId(id)
                Return If(node Is Nothing, Nothing, New Element(node))
            End Function

            ''' <summary>The body, or the whole page where it has none, as a browser wraps plain text.</summary>
            Public ReadOnly Property Body As Element
                Get
                    Return New Element(If(Html.DocumentNode.SelectSingleNode("//body"), Html.DocumentNode))
                End Get
            End Property

            Public ReadOnly Property Title As String
                Get
                    Return If(Html.DocumentNode.SelectSingleNode("//title")?.InnerText, "")
                End Get
            End Property
        End Class

        ''' <summary>An element of the loaded page.</summary>
        Public Class Element
            Private ReadOnly Node As HtmlAgilityPack.HtmlNode

            Public Sub New(node As HtmlAgilityPack.HtmlNode)
                Me.Node = node
            End Sub

            Public Function GetAttribute(name As String) As String
                Return Node.GetAttributeValue(name, "")
            End Function

            Public Sub SetAttribute(name As String, value As String)
                Node.SetAttributeValue(name, value)
            End Sub

            ''' <summary>No script runs and no form is submitted, so a click changes nothing.</summary>
            Public Function InvokeMember(name As String) As Object
                Return Nothing
            End Function

            Public ReadOnly Property InnerText As String
                Get
                    Return Node.InnerText
                End Get
            End Property

            Public ReadOnly Property InnerHtml As String
                Get
                    Return Node.InnerHtml
                End Get
            End Property
        End Class
    End Class
End Namespace

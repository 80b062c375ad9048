' Stand-in for the WebBrowser ActiveX control (AxSHDocVw.AxWebBrowser and the SHDocVw command
' enums), which needs the Windows browser engine. It is a plain control, not an ActiveX host: it
' loads the page it is sent (a file, or a web page over HTTP), shows its text with the page's links
' clickable, and raises the browser events BeforeNavigate2 (which can cancel), DocumentComplete,
' NewWindow2 (a link that asks for a new window) and StatusTextChange (the link under the mouse).
' It runs no script. Like a browser's, its text follows only its own zoom and text size.
Imports System.ComponentModel
Imports System.IO
Imports System.Net

Namespace SHDocVw

    Public Enum OLECMDID
        OLECMDID_ZOOM = 19
        OLECMDID_HIDETOOLBARS = 24
        OLECMDID_OPTICAL_ZOOM = 63
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DONTPROMPTUSER = 2
    End Enum

End Namespace

Namespace AxSHDocVw

    Public Class DWebBrowserEvents2_BeforeNavigate2Event
        Public uRL As Object
        Public cancel As Boolean
        Public Sub New(ByVal uRL As Object)
            Me.uRL = uRL
        End Sub
    End Class

    Public Class DWebBrowserEvents2_DocumentCompleteEvent
        Public uRL As Object
        Public Sub New(ByVal uRL As Object)
            Me.uRL = uRL
        End Sub
    End Class

    Public Class DWebBrowserEvents2_NewWindow2Event
        Public cancel As Boolean
    End Class

    Public Class DWebBrowserEvents2_StatusTextChangeEvent
        Public text As String
        Public Sub New(ByVal text As String)
            Me.text = text
        End Sub
    End Class

    Public Class AxWebBrowser
        Inherits Panel
        Implements ISupportInitialize

        Public Event BeforeNavigate2(ByVal sender As Object, ByVal e As DWebBrowserEvents2_BeforeNavigate2Event)
        Public Event DocumentComplete(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)
        Public Event NewWindow2(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NewWindow2Event)
        Public Event StatusTextChange(ByVal sender As Object, ByVal e As DWebBrowserEvents2_StatusTextChangeEvent)

        ' Text size steps 0 (smallest) to 4 (largest), as the browser's text size command takes them.
        Private Shared ReadOnly textSizes() As Single = {0.8F, 0.9F, 1.0F, 1.2F, 1.4F}
        Private view As PageView
        Private page As New mshtml.HTMLDocument
        Private address As String = ""
        Private ReadOnly history As New List(Of String)
        Private historyIndex As Integer = -1
        Private zoomPercent As Integer = 100
        Private textSize As Integer = 2

        Public Sub New()
            AutoScroll = True
            BackColor = SystemColors.Window
            NewView()
        End Sub

        ''' <summary>Each page gets a view of its own: a LinkLabel keeps the place of the last link
        ''' used, which would not fit the links of another page.</summary>
        Private Sub NewView()
            If view IsNot Nothing Then
                Controls.Remove(view)
                view.Dispose()
            End If
            view = New PageView With {.Location = New Point(4, 4), .UseMnemonic = False}
            Controls.Add(view)
            AddHandler view.LinkClicked, AddressOf view_LinkClicked
            AddHandler view.LinkHovered, AddressOf view_LinkHovered
        End Sub

        Public Property ContainingControl As ContainerControl
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property LocationURL As String
            Get
                Return address
            End Get
        End Property

        Public ReadOnly Property Document As Object
            Get
                Return page
            End Get
        End Property

        Public Sub Navigate(ByVal URL As String)
            Go(URL, 0)
        End Sub

        Public Sub Navigate2(ByVal URL As Object)
            Go(CStr(URL), 0)
        End Sub

        Public Sub GoBack()
            If historyIndex > 0 Then Go(history(historyIndex - 1), -1)
        End Sub

        Public Sub GoForward()
            If historyIndex < history.Count - 1 Then Go(history(historyIndex + 1), 1)
        End Sub

        ''' <summary>Pages load at once, so there is never a load to stop.</summary>
        Public Sub [Stop]()
        End Sub

        Public Sub Refresh2(Optional ByVal level As Object = Nothing)
            If address <> "" Then Load(address)
        End Sub

        ''' <summary>Optical zoom takes a percentage, text size a step 0-4; either, asked with no
        ''' value in, gives its present value out.</summary>
        Public Sub ExecWB(ByVal cmdID As SHDocVw.OLECMDID, ByVal cmdexecopt As SHDocVw.OLECMDEXECOPT, Optional ByRef pvaIn As Object = Nothing, Optional ByRef pvaOut As Object = Nothing)
            Select Case cmdID
                Case SHDocVw.OLECMDID.OLECMDID_OPTICAL_ZOOM
                    If IsNumeric(pvaIn) Then zoomPercent = Math.Max(10, Math.Min(1000, CInt(pvaIn)))
                    pvaOut = zoomPercent
                Case SHDocVw.OLECMDID.OLECMDID_ZOOM
                    If IsNumeric(pvaIn) Then textSize = Math.Max(0, Math.Min(4, CInt(pvaIn)))
                    pvaOut = textSize
            End Select
            ShowText()
        End Sub

        ' stepInHistory: 0 opens a new page (dropping any forward history); -1 and 1 move back and forward.
        Private Sub Go(ByVal url As String, ByVal stepInHistory As Integer)
            If url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse url.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                Try
                    url = New Uri(url).AbsoluteUri
                Catch ex As UriFormatException
                End Try
            End If
            Dim before As New DWebBrowserEvents2_BeforeNavigate2Event(url)
            RaiseEvent BeforeNavigate2(Me, before)
            If before.cancel Then Exit Sub
            Load(url)
            If stepInHistory = 0 Then
                history.RemoveRange(historyIndex + 1, history.Count - historyIndex - 1)
                history.Add(address)
                historyIndex = history.Count - 1
            Else
                historyIndex += stepInHistory
            End If
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(address))
        End Sub

        Private Sub Load(ByVal url As String)
            Try
                If url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse url.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                    Using client As New WebClient With {.Encoding = System.Text.Encoding.UTF8}
                        page = mshtml.HTMLDocument.FromHtml(client.DownloadString(url), url)
                    End Using
                    address = url
                Else
                    ' A file: URL (any number of slashes) or a plain path, Windows or not.
                    Dim path As String = url
                    Dim fragment As String = ""
                    If path.StartsWith("file:", StringComparison.OrdinalIgnoreCase) Then
                        If path.IndexOf("#"c) >= 0 Then fragment = path.Substring(path.IndexOf("#"c)) : path = path.Substring(0, path.IndexOf("#"c))
                        path = Uri.UnescapeDataString(path.Substring(5)).TrimStart("/"c)
                        If Not (path.Length > 1 AndAlso path(1) = ":"c) Then path = "/" & path
                    End If
                    address = "file:///" & path.Replace("\", "/").TrimStart("/"c) & fragment
                    Dim content As String = File.ReadAllText(path)
                    If path.EndsWith(".htm", StringComparison.OrdinalIgnoreCase) OrElse path.EndsWith(".html", StringComparison.OrdinalIgnoreCase) Then
                        page = mshtml.HTMLDocument.FromHtml(content, address)
                    Else
                        page = mshtml.HTMLDocument.FromText(content)
                    End If
                End If
            Catch ex As Exception
                address = url
                page = mshtml.HTMLDocument.FromText("The page " & url & " cannot be shown: " & ex.Message)
            End Try
            NewView()
            ShowText()
            AutoScrollPosition = New Point(0, 0)
        End Sub

        Private Sub ShowText()
            view.Font = New Font(DefaultFont.FontFamily, DefaultFont.Size * zoomPercent / 100.0F * textSizes(textSize))
            view.Text = page.Text
            view.Links.Clear()
            For Each link As mshtml.HTMLAnchor In page.Links
                view.Links.Add(link.Start, link.Length, link)
            Next
            LayOutText()
        End Sub

        Private Sub LayOutText()
            Dim width As Integer = Math.Max(40, ClientSize.Width - 8 - SystemInformation.VerticalScrollBarWidth)
            view.Size = New Size(width, TextRenderer.MeasureText(view.Text & " ", view.Font, New Size(width, Integer.MaxValue), TextFormatFlags.WordBreak).Height + 8)
        End Sub

        Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
            MyBase.OnResize(eventargs)
            LayOutText()
        End Sub

        Private Sub view_LinkHovered(ByVal href As String)
            RaiseEvent StatusTextChange(Me, New DWebBrowserEvents2_StatusTextChangeEvent(href))
        End Sub

        ' A link that names another window asks for a new one; allowed, it opens in a window of its own.
        ' The page goes on once this click's event is over, as a browser's does.
        Private Sub view_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            Dim link As mshtml.HTMLAnchor = CType(e.Link.LinkData, mshtml.HTMLAnchor)
            BeginInvoke(New MethodInvoker(
                Sub()
                    If link.target = "" OrElse link.target = "_self" OrElse link.target = "_top" OrElse link.target = "_parent" Then
                        Navigate(link.href)
                        Exit Sub
                    End If
                    Dim request As New DWebBrowserEvents2_NewWindow2Event
                    RaiseEvent NewWindow2(Me, request)
                    If request.cancel Then Exit Sub
                    Dim window As New Form With {.Text = link.href, .Size = New Size(640, 480)}
                    Dim browser As New AxWebBrowser With {.Dock = DockStyle.Fill}
                    window.Controls.Add(browser)
                    window.Show()
                    browser.Navigate(link.href)
                End Sub))
        End Sub

        ''' <summary>The page's text; tells when the mouse comes onto a link (its address) or leaves it ("").</summary>
        Private Class PageView
            Inherits LinkLabel

            Public Event LinkHovered(ByVal href As String)
            Private hovered As String = ""

            Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
                MyBase.OnMouseMove(e)
                Dim link As LinkLabel.Link = PointInLink(e.X, e.Y)
                Dim href As String = If(link Is Nothing, "", CType(link.LinkData, mshtml.HTMLAnchor).href)
                If href <> hovered Then
                    hovered = href
                    RaiseEvent LinkHovered(href)
                End If
            End Sub

            Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
                MyBase.OnMouseLeave(e)
                If hovered <> "" Then
                    hovered = ""
                    RaiseEvent LinkHovered("")
                End If
            End Sub
        End Class

    End Class

End Namespace

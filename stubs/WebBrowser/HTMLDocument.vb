' Stand-in for the page objects of the WebBrowser control (mshtml), part of the plain browser
' stand-in in AxWebBrowser.vb: a page read as its text and links, and its elements with the few
' members the viewer reads and sets (body.id, body.all, id, style.display, src). HTMLWindow2 is only
' declared, as the stand-in runs no script.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Namespace mshtml

    Public Class HTMLWindow2
    End Class

    Public Class HTMLStyle
        Public display As String = ""
    End Class

    Public Class HTMLElement
        Public id As String
        Public src As String
        Public ReadOnly style As New HTMLStyle
        Public ReadOnly all As New HTMLElementCollection
    End Class

    Public Class HTMLElementCollection
        Implements IEnumerable

        Private ReadOnly items As New List(Of HTMLElement)

        Public ReadOnly Property length As Integer
            Get
                Return items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As HTMLElement
            Get
                Return items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function

        Friend Sub Add(ByVal element As HTMLElement)
            items.Add(element)
        End Sub
    End Class

    ''' <summary>A link of the page: where it goes, the window it names, and where its text is.</summary>
    Public Class HTMLAnchor
        Public href As String
        Public target As String
        Friend Start, Length As Integer
    End Class

    Public Class HTMLDocument
        Public ReadOnly body As New HTMLElement
        Friend ReadOnly Links As New List(Of HTMLAnchor)
        Private ReadOnly shown As New StringBuilder

        Private Shared ReadOnly tagPattern As New Regex("<!--.*?-->|<(/?)([a-zA-Z][a-zA-Z0-9]*)((?:[^>""']|""[^""]*""|'[^']*')*)>", RegexOptions.Singleline)
        Private Shared ReadOnly attributePattern As New Regex("([a-zA-Z_:][-\w:.]*)\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s""'>]+))")
        Private Shared ReadOnly lineTags As New List(Of String)(New String() {"p", "div", "tr", "table", "li", "ul", "ol", "h1", "h2", "h3", "h4", "h5", "h6", "hr", "blockquote"})

        Friend ReadOnly Property Text As String
            Get
                Return shown.ToString()
            End Get
        End Property

        Friend Shared Function FromText(ByVal content As String) As HTMLDocument
            Dim page As New HTMLDocument
            page.shown.Append(content)
            Return page
        End Function

        ''' <summary>Text between tags, with white space folded as a browser does; lines break at
        ''' block tags; script, style and title are not shown; relative links are taken from the
        ''' page's base or its own address.</summary>
        Friend Shared Function FromHtml(ByVal html As String, ByVal url As String) As HTMLDocument
            Dim page As New HTMLDocument
            Dim baseUrl As String = url
            Dim position As Integer = 0
            Dim skipTo As String = Nothing
            Dim anchor As HTMLAnchor = Nothing
            For Each m As Match In tagPattern.Matches(html)
                If skipTo Is Nothing Then page.AddText(html.Substring(position, m.Index - position))
                position = m.Index + m.Length
                If m.Value.StartsWith("<!--") Then Continue For
                Dim name As String = m.Groups(2).Value.ToLowerInvariant()
                If m.Groups(1).Value = "/" Then
                    If skipTo = name Then
                        skipTo = Nothing
                    ElseIf skipTo IsNot Nothing Then
                    ElseIf name = "a" AndAlso anchor IsNot Nothing Then
                        anchor.Length = page.shown.Length - anchor.Start
                        If anchor.Length > 0 Then page.Links.Add(anchor)
                        anchor = Nothing
                    ElseIf lineTags.Contains(name) Then
                        page.NewLine(False)
                    End If
                    Continue For
                End If
                If skipTo IsNot Nothing Then Continue For

                Dim attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each a As Match In attributePattern.Matches(m.Groups(3).Value)
                    attributes(a.Groups(1).Value) = WebUtility.HtmlDecode(a.Groups(2).Value & a.Groups(3).Value & a.Groups(4).Value)
                Next
                Dim element As New HTMLElement
                ' An element with no id attribute is left with an id of Nothing, and so is body.id
                ' when the page has no body tag; mshtml gives an empty string for a missing id.
                attributes.TryGetValue("id", element.id)
                ' The src attribute is kept as written, while mshtml resolves an image's src to a
                ' full address against the page.
                attributes.TryGetValue("src", element.src)
                Dim style As String = Nothing
                If attributes.TryGetValue("style", style) Then
                    ' Only the first display declaration in the inline style is read, while a
                    ' browser's inline style keeps the last one.
                    Dim display As Match = Regex.Match(style, "display\s*:\s*([-a-z]+)", RegexOptions.IgnoreCase)
                    If display.Success Then element.style.display = display.Groups(1).Value.ToLowerInvariant()
                End If
                ' Every opening tag goes into body.all, including head elements, the body tag
                ' itself and script, style and title, whereas mshtml's body.all holds only the
                ' elements inside the body.
                page.body.all.Add(element)

                Dim href As String = Nothing
                Select Case name
                    Case "script", "style", "title"
                        skipTo = name
                    Case "base"
                        If attributes.TryGetValue("href", href) Then baseUrl = href
                    Case "body"
                        page.body.id = element.id
                    Case "a"
                        If attributes.TryGetValue("href", href) Then
                            anchor = New HTMLAnchor With {.href = Resolve(baseUrl, url, href), .Start = page.shown.Length}
                            attributes.TryGetValue("target", anchor.target)
                            If anchor.target Is Nothing Then anchor.target = ""
                        End If
                    Case Else
                        If lineTags.Contains(name) Then page.NewLine(False)
                End Select
                If name = "br" Then page.NewLine(True)
            Next
            If skipTo Is Nothing Then page.AddText(html.Substring(position))
            Return page
        End Function

        Private Shared Function Resolve(ByVal baseUrl As String, ByVal url As String, ByVal href As String) As String
            If href.StartsWith("#") Then
                Return If(url.IndexOf("#"c) >= 0, url.Substring(0, url.IndexOf("#"c)), url) & href
            End If
            If Regex.IsMatch(href, "^[a-zA-Z][-a-zA-Z0-9+.]*:") Then Return href
            Try
                Return New Uri(New Uri(baseUrl), href).AbsoluteUri
            Catch ex As UriFormatException
                Return href
            End Try
        End Function

        Private Sub AddText(ByVal html As String)
            Dim text As String = WebUtility.HtmlDecode(Regex.Replace(html, "\s+", " "))
            If shown.Length = 0 OrElse shown(shown.Length - 1) = ControlChars.Lf Then text = text.TrimStart()
            shown.Append(text)
        End Sub

        ''' <summary>Ends the line (a break always starts a new one; a block only if the line holds text).</summary>
        Private Sub NewLine(ByVal always As Boolean)
            Do While shown.Length > 0 AndAlso shown(shown.Length - 1) = " "c
                shown.Length -= 1
            Loop
            If always OrElse (shown.Length > 0 AndAlso shown(shown.Length - 1) <> ControlChars.Lf) Then shown.Append(vbLf)
        End Sub
    End Class

End Namespace

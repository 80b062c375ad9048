''' <summary>
''' Turns search text into the WHERE clause on LIEntry.SearchTerms, by the same rules as the
''' maintenance program's search: punctuation and stop words go, each word must appear, a word
''' written "-word" must not, and "*all" finds every entry.
''' </summary>
Public Class SearchParser
    ''' <summary>Empty when the text can be searched; otherwise why it cannot.</summary>
    Public ProblemDescription As String = ""
    ''' <summary>"WHERE ... " ending in a space, or empty for "*all".</summary>
    Public WhereClause As String = ""
    Public SearchingAll As Boolean = False
    ''' <summary>The search text as searched: cleaned of punctuation, stop words and extra spaces.</summary>
    Public NewSearchString As String = ""

    Public Sub New(ByVal searchText As String, ByVal stopList() As String, ByVal numberOfStopListItems As Integer)
        Dim i As Integer

        If Trim(searchText) = "" Then
            ProblemDescription = "You must enter some text to search for."
            Exit Sub
        End If

        If searchText.ToLower.Trim = "*all" Then
            SearchingAll = True
            NewSearchString = searchText.Trim
            Exit Sub
        End If

        Dim SimpleSearchText As String = ""

        'Remove unacceptable punctuation from search text; a hyphen stays only before a letter or digit
        For i = 0 To Len(searchText) - 1
            If searchText.Substring(i, 1) = " " Or IsAlphanumeric(searchText.Substring(i, 1)) Then
                SimpleSearchText = SimpleSearchText & searchText.Substring(i, 1)
            ElseIf searchText.Substring(i, 1) = "-" AndAlso _
                i <> searchText.Length - 1 AndAlso _
                IsAlphanumeric(searchText.Substring(i + 1, 1)) Then
                SimpleSearchText = SimpleSearchText & searchText.Substring(i, 1)
            End If
        Next

        'Clear stop list words, matched only between spaces
        If numberOfStopListItems > 0 Then
            SimpleSearchText = " " & SimpleSearchText & " "
            For i = 0 To numberOfStopListItems - 1
                Dim item As String = stopList(i)
                Dim working As Boolean = True
                Do While working
                    Dim position As Integer = SimpleSearchText.ToLower.IndexOf(" " & item.ToLower & " ")
                    If position >= 0 Then
                        SimpleSearchText = SimpleSearchText.Replace(" " & SimpleSearchText.Substring(position + 1, item.Length) & " ", " ")
                    Else
                        working = False
                    End If
                Loop
            Next
        End If

        'Remove double spaces
        Do While SimpleSearchText.IndexOf("  ") >= 0
            SimpleSearchText = SimpleSearchText.Replace("  ", " ")
        Loop
        NewSearchString = Trim(SimpleSearchText)

        If NewSearchString = "" Then
            ProblemDescription = "After removing punctuation, there is no text to search for."
            Exit Sub
        End If

        'Every plain word must appear in SearchTerms; the excluded words follow
        Dim words() As String = NewSearchString.Split(" "c)
        For Each word As String In words
            If Not word.StartsWith("-") Then
                WhereClause = WhereClause & If(WhereClause = "", "WHERE ", "AND ") & "[SearchTerms] LIKE '%" & word & "%' "
            End If
        Next
        For Each word As String In words
            If word.StartsWith("-") Then
                WhereClause = WhereClause & If(WhereClause = "", "WHERE ", "AND ") & "[SearchTerms] NOT LIKE '%" & word.Substring(1) & "%' "
            End If
        Next
    End Sub

    Private Shared Function IsAlphanumeric(ByVal text As String) As Boolean
        Return (text.ToUpper >= "A" And text.ToUpper <= "Z") Or (text >= "0" And text <= "9")
    End Function
End Class

''' <summary>
''' Text helpers for building search terms.
''' </summary>
Public Module Helpers

    ''' <summary>
    ''' The lower-cased words joined by the separator. An empty list gives an empty string.
    ''' </summary>
    Public Function GetSeparatedList(ByVal list() As String, ByVal separator As String) As String
        Return String.Join(separator, list.Select(Function(word) word.ToLower))
    End Function

    ''' <summary>
    ''' Results are lower case, longer than one character, not stop words, and sorted. Only ASCII
    ''' letters and digits survive. A word that starts with a kept word replaces it, and a prefix of
    ''' a kept word is dropped, so "help helping he" gives "helping". Never Nothing.
    ''' </summary>
    Public Function ParseTermsFromString(ByVal searchTerms As String, ByVal separator As String, ByVal stopList() As String, ByVal numberOfStops As Integer) As String()
        Dim cleaned As New System.Text.StringBuilder
        For Each letter As Char In searchTerms.ToLower
            If letter = separator OrElse (letter >= "a"c AndAlso letter <= "z"c) OrElse (letter >= "0"c AndAlso letter <= "9"c) Then
                cleaned.Append(letter)
            Else
                cleaned.Append(" "c)
            End If
        Next
        Dim searchWords As New List(Of String)
        For Each word As String In cleaned.ToString.Split(New String() {separator}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To numberOfStops - 1
                If String.Compare(word, stopList(i), True) = 0 Then word = ""
            Next
            If word.Length > 1 Then
                Dim skipWord As Boolean = False
                For i As Integer = 0 To searchWords.Count - 1
                    If word.StartsWith(searchWords(i)) Then
                        searchWords(i) = word
                        skipWord = True
                    ElseIf searchWords(i).StartsWith(word) Then
                        skipWord = True
                    End If
                Next
                If Not skipWord Then searchWords.Add(word)
            End If
        Next
        searchWords.Sort()
        Return searchWords.ToArray
    End Function

    ''' <summary>
    ''' Adds the word to the list unless an entry already contains it. The first entry that the
    ''' word contains is replaced by it instead, so the empty seed entry is always replaced.
    ''' </summary>
    Public Sub MergeWordIntoWordList(ByRef words() As String, ByVal word As String)
        For wordNumber As Integer = 0 To words.Length - 1
            If words(wordNumber) = word OrElse words(wordNumber).Contains(word) Then Return
            If word.Contains(words(wordNumber)) Then
                words(wordNumber) = word
                Return
            End If
        Next
        ReDim Preserve words(words.Length)
        words(words.Length - 1) = word
    End Sub

End Module

''' <summary>
''' Holds one entry with its title, reference, text, search terms, timestamps, review date and a
''' three-way popularity choice, plus three child lists: index entries, web links and document
''' links. The keyed constructor loads the LIEntry row and its LIIndexEntry and LILink rows through
''' one liDB result set, closing it before each next query. Save rebuilds the search terms, then in
''' one transaction inserts or updates the entry row and reconciles each child table against a
''' snapshot of its stored rows before committing. Property setters and list changes set mHasChanged
''' and raise the matching Changed events. Delete removes the child rows and then the entry row.
''' </summary>
Public Class LIEntry
    ''' <summary>
    ''' Zero means the entry has no database row yet; Save uses this to choose INSERT over UPDATE
    ''' and then reads back the new key.
    ''' </summary>
    Private mDataKeyField As Integer = 0
    Private mTitle As String = ""
    Private mReference As String = ""
    Private mText As String = ""
    Private mSearchTerms As String = ""
    ''' <summary>
    ''' Both timestamps are kept as formatted text, not dates; after a load or a save,
    ''' mWhenLastChanged also ends with " by " and the user name.
    ''' </summary>
    Private mWhenAdded As String = ""
    Private mWhenLastChanged As String = ""
    ''' <summary>
    ''' An empty review date means none is set; Save writes Null for it and IsValid accepts it.
    ''' </summary>
    Private mReviewDate As String = ""
    ''' <summary>
    ''' The three flags stand for Popularity column values 1 (high), 2 (normal) and 3 (obscure); a
    ''' new entry defaults to normal.
    ''' </summary>
    Private mNormalPopularity As Boolean = True
    Private mHighPopularity As Boolean = False
    Private mObscurePopularity As Boolean = False
    ''' <summary>
    ''' Starts True so a newly created, never saved entry counts as unsaved; loading and saving
    ''' reset it to False.
    ''' </summary>
    Private mHasChanged As Boolean = True
    ''' <summary>
    ''' While True, ChangeInGrid ignores list changes so building the entry does not mark it
    ''' changed.
    ''' </summary>
    Private mBeingConstructed As Boolean = True

    Public Event WhenAddedChanged As System.EventHandler
    Public Event TextChanged As System.EventHandler
    Public Event HasChangedChanged As System.EventHandler
    Public Event ObscurePopularityChanged As System.EventHandler
    Public Event NormalPopularityChanged As System.EventHandler
    Public Event HighPopularityChanged As System.EventHandler
    Public Event ReviewDateChanged As System.EventHandler
    Public Event WhenLastChangedChanged As System.EventHandler
    Public Event DataKeyFieldChanged As System.EventHandler
    Public Event SearchTermsChanged As System.EventHandler
    Public Event ReferenceChanged As System.EventHandler
    ''' <summary>
    ''' The lists are declared WithEvents, but the constructors attach ChangeInGrid to each
    ''' ListChanged event with AddHandler.
    ''' </summary>
    Private WithEvents mIndexEntries As New IndexEntries
    Private WithEvents mWebLinks As New WebLinks
    Private WithEvents mDocumentLinks As New DocumentLinks
    Public Event TitleChanged As System.EventHandler
    Public Event IsValidChanged As System.EventHandler

    ''' <summary>
    ''' Save fills an array of these as a snapshot of the child rows now stored. RecordId is the row
    ''' key, DataRead holds the values compared against the in-memory item, and RecordProcessed
    ''' marks rows that some in-memory item matched; rows left unmarked are deleted.
    ''' </summary>
    Private Structure RecordPointer
        Dim RecordId As Integer
        Dim RecordProcessed As Boolean
        Dim DataRead As String
    End Structure

    ''' <summary>
    ''' Builds an unsaved entry with key 0 and empty fields, then raises the Changed event for each
    ''' field so listeners can read the starting values.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        mBeingConstructed = True
        mDataKeyField = 0
        mTitle = ""
        mReference = ""
        mText = ""
        mSearchTerms = ""
        mWhenAdded = ""
        mWhenLastChanged = ""
        mReviewDate = ""
        mHighPopularity = False
        mNormalPopularity = True
        mObscurePopularity = False
        ' Fresh lists replace the field initialisers before the handlers are attached, so
        ' ChangeInGrid is wired to the instances this entry exposes.
        mIndexEntries = New IndexEntries
        mWebLinks = New WebLinks
        mDocumentLinks = New DocumentLinks
        AddHandler mIndexEntries.ListChanged, AddressOf ChangeInGrid
        AddHandler mDocumentLinks.ListChanged, AddressOf ChangeInGrid
        AddHandler mWebLinks.ListChanged, AddressOf ChangeInGrid
        mHasChanged = True
        mBeingConstructed = False
        RaiseEvent DataKeyFieldChanged(Me, New System.EventArgs)
        RaiseEvent TitleChanged(Me, New System.EventArgs)
        RaiseEvent ReferenceChanged(Me, New System.EventArgs)
        RaiseEvent TextChanged(Me, New System.EventArgs)
        RaiseEvent SearchTermsChanged(Me, New System.EventArgs)
        RaiseEvent WhenAddedChanged(Me, New System.EventArgs)
        RaiseEvent WhenLastChangedChanged(Me, New System.EventArgs)
        RaiseEvent ReviewDateChanged(Me, New System.EventArgs)
        RaiseEvent HighPopularityChanged(Me, New System.EventArgs)
        RaiseEvent NormalPopularityChanged(Me, New System.EventArgs)
        RaiseEvent ObscurePopularityChanged(Me, New System.EventArgs)
        RaiseEvent HasChangedChanged(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Loads the entry whose ItemId equals DataKeyField, then its index entries ordered by text and
    ''' its links ordered by SequenceNumber. Throws if a query fails or no entry row exists. The
    ''' liDB object holds one result set at a time, so each query's results are closed before the
    ''' next is run.
    ''' </summary>
    Public Sub New(ByVal DataKeyField As Integer, ByVal Database As liDB)
        ' call to base class constructor
        MyBase.New()

        mBeingConstructed = True

        Try
            ' Str puts a leading space before a non-negative number, so 42 gives " 42", which
            ' still reads as valid SQL after the "=".
            Database.ExecuteToResults("Select * From LIEntry Where [ItemId] =" & Str(DataKeyField))
        Catch ex As Exception
            ' Only the message of the underlying exception is kept, wrapped with the requested
            ' key.
            Throw New Exception("Problem retrieving item" & Str(DataKeyField) & "." & vbCrLf & "Problem is: " & ex.Message)
        End Try

        ' The results are closed before throwing so the shared reader is not left open for the
        ' next caller.
        If Not Database.HasRows Then
            Database.CloseResults()
            Throw New Exception("Item" & Str(DataKeyField) & " does not exist in the database")
        Else
            With Database
                .Read()
                mTitle = .GetString(.GetOrdinal("ItemTitle"))
                mReference = .GetString(.GetOrdinal("ItemRef"))
                mText = .GetString(.GetOrdinal("ItemText"))
                mSearchTerms = .GetString(.GetOrdinal("SearchTerms"))
                ' The invariant culture keeps English month names whatever the machine locale;
                ' Save later embeds this same text between # delimiters.
                mWhenAdded = .GetDateTime(.GetOrdinal("WhenAdded")).ToString("d MMMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
                ' The loaded text has the form "<date time> by <ModifiedBy>", which matches what
                ' Save leaves in the field after a commit.
                mWhenLastChanged = .GetDateTime(.GetOrdinal("WhenLastChanged")).ToString("d MMMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & " by " & _
                    .GetString(.GetOrdinal("ModifiedBy"))
                ' A Null review date becomes an empty string, which Save and IsValid treat as no
                ' review date.
                If Database.IsDBNull(.GetOrdinal("ReviewDate")) Then
                    mReviewDate = ""
                Else
                    ' Unlike the two timestamps, this format uses the current culture; the
                    ' ReviewDate setter produces the same form.
                    mReviewDate = .GetDateTime(.GetOrdinal("ReviewDate")).ToString("d MMMM yyyy")
                End If
                ' A stored value outside 1 to 3 leaves all three flags False; Save's Else branch
                ' would then write 2 for such an entry.
                mHighPopularity = (.GetByte(.GetOrdinal("Popularity")) = 1)
                mNormalPopularity = (.GetByte(.GetOrdinal("Popularity")) = 2)
                mObscurePopularity = (.GetByte(.GetOrdinal("Popularity")) = 3)

                ' Trim(Str(42)) gives "42", which the assignment turns back into the Integer 42.
                mDataKeyField = Trim(Str(DataKeyField))

                ' This must close before the index query, because the same liDB reader serves
                ' every query.
                .CloseResults()

                Try
                    .ExecuteToResults("Select * From LIIndexEntry Where [ItemId] =" & Str(DataKeyField) & " ORDER BY [IndexEntry]")
                Catch ex As Exception
                    Throw New Exception("Problem retrieving index items for id" & Str(DataKeyField) & "." & vbCrLf & "Problem is: " & ex.Message)
                End Try

                ' Ordinals are looked up once, outside the read loop.
                Dim intIndexIdField As Integer = .GetOrdinal("IndexId")
                Dim intIndexEntryField As Integer = .GetOrdinal("IndexEntry")
                Dim newIndex As IndexEntry
                While Database.Read()
                    ' Rows whose text equals the title are kept out of IndexEntries. Save checks
                    ' for the title row on its own and keeps or inserts it, so the list holds only
                    ' the extra index entries.
                    If .GetString(intIndexEntryField) <> mTitle Then
                        ' IsNew False and a nonzero IndexId mark the item as already stored; Save
                        ' treats IndexId 0 as new.
                        newIndex = Me.IndexEntries.AddNew()
                        newIndex.IndexId = .GetInt32(intIndexIdField)
                        newIndex.DataKeyField = DataKeyField
                        newIndex.Text() = .GetString(intIndexEntryField)
                        newIndex.IsNew = False
                        newIndex.ContainingEntry = Me
                    End If
                End While
                .CloseResults()

                Try
                    .ExecuteToResults("Select * From LILink Where [ItemId] =" & Str(DataKeyField) & " ORDER BY [SequenceNumber]")
                Catch ex As Exception
                    Throw New Exception("Problem retrieving links for id" & Str(DataKeyField) & "." & vbCrLf & "Problem is: " & ex.Message)
                End Try
                Dim intLinkIdField As Integer = .GetOrdinal("LinkId")
                Dim intSequenceNumberField As Integer = .GetOrdinal("SequenceNumber")
                Dim intWebLinkField As Integer = .GetOrdinal("WebLink")
                Dim intAddressField As Integer = .GetOrdinal("Address")
                Dim intAddressDescriptionField As Integer = .GetOrdinal("AddressDescription")
                Dim newWebLink As WebLink
                Dim newDocumentLink As DocumentLink
                Dim tempSeqNumber As Int16
                While .Read()
                    ' The WebLink column splits LILink rows between the two lists. Both kinds
                    ' share the table and its LinkId key.
                    If .GetBoolean(intWebLinkField) Then
                        newWebLink = Me.WebLinks.AddNew
                        newWebLink.LinkId = .GetInt32(intLinkIdField)
                        newWebLink.DataKeyField = DataKeyField
                        ' The Int16 sequence number is kept as text formatted "#0", so 7 becomes
                        ' "7". Save compares this text with the stored row formatted the same way,
                        ' so the two formats must stay alike.
                        tempSeqNumber = .GetInt16(intSequenceNumberField)
                        newWebLink.SequenceNumber = tempSeqNumber.ToString("#0")
                        newWebLink.Address = .GetString(intAddressField)
                        newWebLink.AddressDescription = .GetString(intAddressDescriptionField)
                        newWebLink.IsNew = False
                        newWebLink.ContainingEntry = Me

                    Else
                        newDocumentLink = Me.DocumentLinks.AddNew
                        newDocumentLink.LinkId = .GetInt32(intLinkIdField)
                        newDocumentLink.DataKeyField = DataKeyField
                        tempSeqNumber = .GetInt16(intSequenceNumberField)
                        newDocumentLink.SequenceNumber = tempSeqNumber.ToString("#0")
                        newDocumentLink.Address = .GetString(intAddressField)
                        newDocumentLink.AddressDescription = .GetString(intAddressDescriptionField)
                        newDocumentLink.IsNew = False
                        newDocumentLink.ContainingEntry = Me

                    End If
                End While
                Database.CloseResults()
            End With
        End If
        ' The handlers are attached only after loading, so the AddNew calls above did not mark the
        ' freshly loaded entry as changed.
        mHasChanged = False
        mBeingConstructed = False
        AddHandler mIndexEntries.ListChanged, AddressOf ChangeInGrid
        AddHandler mDocumentLinks.ListChanged, AddressOf ChangeInGrid
        AddHandler mWebLinks.ListChanged, AddressOf ChangeInGrid
        ' The Changed events are raised once the load is complete so listeners read the loaded
        ' values.
        RaiseEvent DataKeyFieldChanged(Me, New System.EventArgs)
        RaiseEvent TitleChanged(Me, New System.EventArgs)
        RaiseEvent ReferenceChanged(Me, New System.EventArgs)
        RaiseEvent TextChanged(Me, New System.EventArgs)
        RaiseEvent SearchTermsChanged(Me, New System.EventArgs)
        RaiseEvent WhenAddedChanged(Me, New System.EventArgs)
        RaiseEvent WhenLastChangedChanged(Me, New System.EventArgs)
        RaiseEvent ReviewDateChanged(Me, New System.EventArgs)
        RaiseEvent HighPopularityChanged(Me, New System.EventArgs)
        RaiseEvent NormalPopularityChanged(Me, New System.EventArgs)
        RaiseEvent ObscurePopularityChanged(Me, New System.EventArgs)
        RaiseEvent HasChangedChanged(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' CurrentUser is written to ModifiedBy, and the stop list is passed on to ParseTermsFromString
    ''' for the title words. A new entry gets its key and each new child gets its id from the rows
    ''' just inserted. Any database failure rolls back and throws with a message naming the step
    ''' that failed.
    ''' </summary>
    Public Sub Save(ByVal Database As liDB, ByRef CurrentUser As String, ByRef StopListItems() As String, ByVal NumberOfStopListItems As Integer)
        Dim strSQLStatement As String
        Dim intLoop As Integer
        Dim intRecordCount As Integer
        Dim aPointerArray() As RecordPointer
        Dim aWordsArray() As String
        Dim aSearchTermsList() As String
        ' The key from before the save, which the Catch near the end uses to put the entry back if
        ' the child updates fail.
        Dim intOriginalKey As Integer = mDataKeyField

        ' One timestamp serves both fields of a new entry, so its WhenAdded equals its
        ' WhenLastChanged. The " by " user suffix is added only after the commit.
        mWhenLastChanged = Now().ToString("d MMMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)

        ' The title is split on spaces and filtered by the stop list. BuildSearchTerms merges
        ' those words with terms from the index entries, and the result is sorted and joined with
        ' single spaces.
        aWordsArray = ParseTermsFromString(mTitle, " ", StopListItems, numberOfStopListItems)
        aSearchTermsList = BuildSearchTerms(aWordsArray)
        Array.Sort(aSearchTermsList)
        mSearchTerms = GetSeparatedList(aSearchTermsList, " ")
        ' Truncation keeps the first 255 characters, so a 260-character list loses its last five,
        ' even in the middle of a word.
        If Len(mSearchTerms) > 255 Then
            MessageBox.Show("Warning: The database could not store all the search terms you have listed.", "Too many search terms", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            mSearchTerms = mSearchTerms.Substring(0, 255)
        End If
        ' This event fires before any database write, so listeners see the new terms even if the
        ' save later fails.
        RaiseEvent SearchTermsChanged(Me, New System.EventArgs)

        ' Every write from here to the commit shares this transaction, and each failure path calls
        ' Rollback before throwing.
        Database.BeginTransaction()

        If mDataKeyField = 0 Then
            ' A new entry's WhenAdded is the time of its first save.
            mWhenAdded = mWhenLastChanged
            Try
                ' The ReviewDate column is named only when a date is set. The values appended
                ' below must follow the same column order: popularity, RequiresPTags, the optional
                ' date, then ModifiedBy.
                strSQLStatement = "" _
                        & "INSERT INTO LIEntry ([ItemTitle], [ItemRef], [ItemText], [SearchTerms], [WhenAdded], [WhenLastChanged], [Popularity], [RequiresPTags]"
                If mReviewDate <> "" Then
                    strSQLStatement = strSQLStatement & ", [ReviewDate]"
                End If
                ' Text values go through SQLSafe inside quotes. Date values are the formatted text
                ' placed between # delimiters.
                strSQLStatement = strSQLStatement & ", [ModifiedBy]) " _
                        & "VALUES ('" _
                        & SQLSafe(mTitle) & "', '" _
                        & SQLSafe(mReference) & "', '" _
                        & SQLSafe(mText) & "', " _
                        & "'" & SQLSafe(mSearchTerms) & "', #" _
                        & mWhenAdded & "#, #" _
                        & mWhenLastChanged & "#"
                ' High wins over obscure and obscure over normal. If all three flags are False,
                ' the Else branch writes 2.
                If mHighPopularity Then
                    strSQLStatement = strSQLStatement & ", 1"
                ElseIf mObscurePopularity Then
                    strSQLStatement = strSQLStatement & ", 3"
                Else ' it must be normal
                    strSQLStatement = strSQLStatement & ", 2"
                End If
                ' RequiresPTags is written as -1 on every insert, and the update branch does the
                ' same.
                strSQLStatement = strSQLStatement & ", -1"
                If mReviewDate <> "" Then
                    strSQLStatement = strSQLStatement & ", #" & SQLDate(mReviewDate) & "#"
                End If
                strSQLStatement = strSQLStatement & ", '" _
                        & SQLSafe(CurrentUser) _
                        & "')"
                Database.ExecuteDirect(strSQLStatement)
            Catch ex As Exception
                Database.Rollback()
                Throw New Exception("Problem inserting a new database entry." & vbCrLf & "Problem is: " & ex.Message)
            End Try
            Try
                ' The new key is taken as the highest ItemId in LIEntry, read inside the same
                ' transaction as the insert.
                Database.ExecuteToResults("SELECT max(ItemId) As NewId From LIEntry")
            Catch ex As Exception
                Database.Rollback()
                Throw New Exception("Problem retrieving entry just added." & vbCrLf & "Problem is: " & ex.Message)
            End Try
            If Not Database.HasRows Then
                Database.CloseResults()
                Database.Rollback()
                Throw New Exception("Cannot find entry we just added to the database.")
            End If
            Database.Read()
            ' From here on mDataKeyField is the new key, which every child statement below uses.
            mDataKeyField = Database.GetInt32(Database.GetOrdinal("NewId"))
            Database.CloseResults()
        Else
            Try
                ' The update rewrites every column, including WhenAdded from its loaded text. An
                ' empty review date clears the stored one to Null.
                strSQLStatement = "UPDATE LIEntry SET "
                strSQLStatement = strSQLStatement & "[ItemTitle] = '" & SQLSafe(mTitle) & "', [ItemRef] = '" & SQLSafe(mReference) & "', "
                strSQLStatement = strSQLStatement & "[SearchTerms] = '" & SQLSafe(mSearchTerms) & "', "
                strSQLStatement = strSQLStatement & "[ItemText] = '" & SQLSafe(mText) & "', [WhenAdded] = #" & mWhenAdded & "#, "
                strSQLStatement = strSQLStatement & "[WhenLastChanged] = #" & mWhenLastChanged & "#, [ModifiedBy] = '" & SQLSafe(CurrentUser) & "'"
                If mHighPopularity Then
                    strSQLStatement = strSQLStatement & ", [Popularity] = 1"
                ElseIf mObscurePopularity Then
                    strSQLStatement = strSQLStatement & ", [Popularity] = 3"
                Else ' it must be normal
                    strSQLStatement = strSQLStatement & ", [Popularity] = 2"
                End If
                strSQLStatement = strSQLStatement & ", [RequiresPTags] = -1"
                If mReviewDate <> "" Then
                    strSQLStatement = strSQLStatement & ", [ReviewDate] = #" & SQLDate(mReviewDate) & "#"
                Else
                    strSQLStatement = strSQLStatement & ", [ReviewDate] = Null"
                End If
                strSQLStatement = strSQLStatement & " WHERE [ItemId] =" & Str(mDataKeyField)
                Database.ExecuteDirect(strSQLStatement)
            Catch ex As Exception
                Database.Rollback()
                Throw New Exception("Problem updating entry id" & Str(mDataKeyField) & "." & vbCrLf & "Problem is: " & ex.Message)
            End Try
        End If


        ' Until the commit, a failure leaves the entry, and for a new entry its links and index
        ' entries, with the keys they had before this save, so that saving again stores them.
        Try
        Try
            ' Snapshot of this entry's stored links. Each in-memory link with a nonzero LinkId is
            ' matched here by id, and any stored row no list item matches is deleted after both
            ' link loops.
            Database.ExecuteToResults("Select * From LILink Where [ItemId] =" & Str(mDataKeyField))
        Catch ex As Exception
            Database.Rollback()
            Throw New Exception("Problem retrieving links for updating for id" & Str(mDataKeyField) & "." & vbCrLf & "Problem is: " & ex.Message)
        End Try

        ' intRecordCount holds the real row count. The array keeps one placeholder element even
        ' when no rows exist, and every loop bounded by intRecordCount - 1 skips it.
        intRecordCount = 0
        ReDim aPointerArray(0)
        If Database.HasRows Then
            Dim intLinkIdField As Integer = Database.GetOrdinal("LinkId")
            Dim intSequenceNumberField As Integer = Database.GetOrdinal("SequenceNumber")
            Dim intWebLinkField As Integer = Database.GetOrdinal("WebLink")
            Dim intAddressField As Integer = Database.GetOrdinal("Address")
            Dim intAddressDescriptionField As Integer = Database.GetOrdinal("AddressDescription")
            While Database.Read()
                ReDim Preserve aPointerArray(intRecordCount)
                aPointerArray(intRecordCount).RecordId = Database.GetInt32(intLinkIdField)
                ' DataRead is "sequence|address|description", for example "3|addr|desc". The loops
                ' below build the same string from each link, so a difference in any of the three
                ' fields causes an UPDATE.
                aPointerArray(intRecordCount).DataRead = Database.GetInt16(intSequenceNumberField).ToString("#0") & "|" & Database.GetString(intAddressField) & "|" & Database.GetString(intAddressDescriptionField)
                aPointerArray(intRecordCount).RecordProcessed = False
                intRecordCount += 1
            End While
        End If
        Database.CloseResults()

        For Each aWebLink As WebLink In mWebLinks
            ' A LinkId of 0 marks a link that has never been stored.
            If aWebLink.LinkId = 0 Then
                ' this is new - insert it
                Try
                    strSQLStatement = "INSERT INTO LILink "
                    strSQLStatement = strSQLStatement & "([ItemId], [SequenceNumber], [WebLink], [Address], [AddressDescription]) "
                    ' SQLNumber passes SequenceNumber through CShort, so text that is not an Int16
                    ' throws, and the save rolls back. WebLink is written as the Yes literal.
                    strSQLStatement = strSQLStatement & "VALUES (" & Trim(Str(mDataKeyField)) & ", " & SQLNumber(aWebLink.SequenceNumber) & ", Yes, '" & SQLSafe(aWebLink.Address) & "', "
                    strSQLStatement = strSQLStatement & "'" & SQLSafe(aWebLink.AddressDescription) & "')"
                    Database.ExecuteDirect(strSQLStatement)
                Catch ex As Exception
                    Database.Rollback()
                    Throw New Exception("Problem inserting a new web link." & vbCrLf & "Problem is: " & ex.Message)
                End Try
                Try
                    ' Sorting this entry's links by LinkId, descending, makes the first row the
                    ' one just inserted.
                    Database.ExecuteToResults("SELECT LinkId From LILink WHERE [ItemId] =" & Str(mDataKeyField) & " ORDER BY [LinkId] Desc")
                Catch ex As Exception
                    Database.Rollback()
                    Throw New Exception("Problem retrieving link just added for id" & Str(mDataKeyField) & "." & vbCrLf & "Problem is: " & ex.Message)
                End Try
                If Not Database.HasRows Then
                    Database.CloseResults()
                    Database.Rollback()
                    Throw New Exception("Cannot find link we just added to the database.")
                End If
                Database.Read()
                ' The new id is stored on the item at once, so a second save updates this row
                ' instead of inserting it again.
                aWebLink.LinkId = Database.GetInt32(Database.GetOrdinal("LinkId"))
                Database.CloseResults()
            Else
                Dim intLoop2 As Integer
                ' This is a linear search of the snapshot. A link whose LinkId is not among this
                ' entry's stored rows is neither inserted nor updated.
                For intLoop2 = 0 To intRecordCount - 1
                    If aPointerArray(intLoop2).RecordId = aWebLink.LinkId Then
                        If aPointerArray(intLoop2).DataRead <> aWebLink.SequenceNumber & "|" & aWebLink.Address & "|" & aWebLink.AddressDescription Then
                            ' data has changed, so update
                            Try
                                strSQLStatement = "UPDATE LILink SET [SequenceNumber] = " & SQLNumber(aWebLink.SequenceNumber) & ", "
                                strSQLStatement = strSQLStatement & "[Address] = '" & SQLSafe(aWebLink.Address) & "', "
                                strSQLStatement = strSQLStatement & "[AddressDescription] = '" & SQLSafe(aWebLink.AddressDescription) & "' "
                                strSQLStatement = strSQLStatement & "WHERE [LinkId] =" & Str(aWebLink.LinkId)
                                Database.ExecuteDirect(strSQLStatement)
                            Catch ex As Exception
                                Database.Rollback()
                                Throw New Exception("Problem updating web link id" & Str(aWebLink.LinkId) & "." & vbCrLf & "Problem is: " & ex.Message)
                            End Try
                        End If
                        ' The row is marked even when nothing changed, so the deletion pass keeps
                        ' it.
                        aPointerArray(intLoop2).RecordProcessed = True
                        Exit For
                    End If
                Next intLoop2
            End If

        Next

        ' Document links go through the same steps as web links, with WebLink written as No.
        For Each aDocumentLink As DocumentLink In mDocumentLinks
            If aDocumentLink.LinkId = 0 Then
                ' this is new - insert it
                Try
                    strSQLStatement = ""
                    strSQLStatement = strSQLStatement & "INSERT INTO LILink "
                    strSQLStatement = strSQLStatement & "([ItemId], [SequenceNumber], [WebLink], [Address], [AddressDescription]) "
                    strSQLStatement = strSQLStatement & "VALUES (" & Trim(Str(mDataKeyField)) & ", " & SQLNumber(aDocumentLink.SequenceNumber) & ", No, '" & SQLSafe(aDocumentLink.Address) & "', "
                    strSQLStatement = strSQLStatement & "'" & SQLSafe(aDocumentLink.AddressDescription) & "')"
                    Database.ExecuteDirect(strSQLStatement)
                Catch ex As Exception
                    Database.Rollback()
                    Throw New Exception("Problem inserting a new document link." & vbCrLf & "Problem is: " & ex.Message)
                End Try
                Try
                    Database.ExecuteToResults("SELECT LinkId From LILink WHERE [ItemId] =" & Str(mDataKeyField) & " ORDER BY [LinkId] Desc")
                Catch ex As Exception
                    Database.Rollback()
                    Throw New Exception("Problem retrieving link just added for id" & Str(mDataKeyField) & "." & vbCrLf & "Problem is: " & ex.Message)
                End Try
                If Not Database.HasRows Then
                    Database.CloseResults()
                    Database.Rollback()
                    Throw New Exception("Cannot find link we just added to the database.")
                End If
                Database.Read()
                aDocumentLink.LinkId = Database.GetInt32(Database.GetOrdinal("LinkId"))
                Database.CloseResults()
            Else
                Dim intLoop2 As Integer
                For intLoop2 = 0 To intRecordCount - 1
                    If aPointerArray(intLoop2).RecordId = aDocumentLink.LinkId Then
                        If aPointerArray(intLoop2).DataRead <> aDocumentLink.SequenceNumber & "|" & aDocumentLink.Address & "|" & aDocumentLink.AddressDescription Then
                            ' data has changed, so update
                            Try
                                strSQLStatement = "UPDATE LILink "
                                strSQLStatement = strSQLStatement & "SET [SequenceNumber] = " & SQLNumber(aDocumentLink.SequenceNumber) & ", [Address] = '" & SQLSafe(aDocumentLink.Address) & "', "
                                strSQLStatement = strSQLStatement & "[AddressDescription] = '" & SQLSafe(aDocumentLink.AddressDescription) & "' "
                                strSQLStatement = strSQLStatement & "WHERE [LinkId] =" & Str(aDocumentLink.LinkId)
                                Database.ExecuteDirect(strSQLStatement)
                            Catch ex As Exception
                                Database.Rollback()
                                Throw New Exception("Problem updating document link id" & Str(aDocumentLink.LinkId) & "." & vbCrLf & "Problem is: " & ex.Message)
                            End Try
                        End If
                        aPointerArray(intLoop2).RecordProcessed = True
                        Exit For
                    End If
                Next intLoop2
            End If
        Next

        ' Unmarked rows are links that appear in neither list, so they are deleted. The id is
        ' joined without Str, so no leading space is added.
        For intLoop = 0 To intRecordCount - 1
            If aPointerArray(intLoop).RecordProcessed = False Then
                Try
                    Database.ExecuteDirect("Delete * FROM LILink WHERE [LinkId] =" & aPointerArray(intLoop).RecordId)
                Catch ex As Exception
                    Database.Rollback()
                    Throw New Exception("Problem deleting link id" & Str(aPointerArray(intLoop).RecordId) & "." & vbCrLf & "Problem is: " & ex.Message)
                End Try
            End If
        Next

        Try
            ' The index entries get the same snapshot and reconciliation, with DataRead holding
            ' only the entry text.
            Database.ExecuteToResults("Select * From LIIndexEntry Where [ItemId] =" & Str(mDataKeyField))
        Catch ex As Exception
            Database.Rollback()
            Throw New Exception("Problem retrieving index entries for updating for id" & Str(mDataKeyField) & "." & vbCrLf & "Problem is: " & ex.Message)
        End Try

        intRecordCount = 0
        ReDim aPointerArray(0)
        If Database.HasRows Then
            Dim intIndexIdField As Integer = Database.GetOrdinal("IndexId")
            Dim intIndexEntryField As Integer = Database.GetOrdinal("IndexEntry")
            While Database.Read()
                ReDim Preserve aPointerArray(intRecordCount)
                aPointerArray(intRecordCount).RecordId = Database.GetInt32(intIndexIdField)
                aPointerArray(intRecordCount).DataRead = Database.GetString(intIndexEntryField)
                aPointerArray(intRecordCount).RecordProcessed = False
                intRecordCount += 1
            End While
        End If
        Database.CloseResults()

        ' The title row is handled first. If any stored row already equals the title, that row is
        ' marked kept and the GoTo skips the insert. Otherwise the title is inserted as a new row.
        ' After a rename, the row with the old title matches nothing (loading left it out of the
        ' list), so the deletion pass removes it.
        For intLoop = 0 To intRecordCount - 1
            If aPointerArray(intLoop).DataRead = mTitle Then
                aPointerArray(intLoop).RecordProcessed = True
                GoTo NextOuterLoop
            End If
        Next
        ' never found a record with the title - so add it as an index entry.
        Try
            ' The inserted title row has no slot in the snapshot, so the deletion pass below
            ' cannot remove it.
            strSQLStatement = "INSERT INTO LIIndexEntry "
            strSQLStatement = strSQLStatement & "([ItemId], [IndexEntry]) "
            strSQLStatement = strSQLStatement & "VALUES (" & Trim(Str(mDataKeyField)) & ", '" & SQLSafe(mTitle) & "')"
            Database.ExecuteDirect(strSQLStatement)
        Catch ex As Exception
            Database.Rollback()
            Throw New Exception("Problem inserting title as a new index entry." & vbCrLf & "Problem is: " & ex.Message)
        End Try
NextOuterLoop:
        For Each anIndex As IndexEntry In mIndexEntries
            ' An IndexId of 0 marks an entry that has never been stored.
            If anIndex.IndexId = 0 Then
                ' this is new - insert it
                Try
                    strSQLStatement = ""
                    strSQLStatement = strSQLStatement & "INSERT INTO LIIndexEntry "
                    strSQLStatement = strSQLStatement & "([ItemId], [IndexEntry]) "
                    strSQLStatement = strSQLStatement & "VALUES (" & Trim(Str(mDataKeyField)) & ", '" & SQLSafe(anIndex.Text) & "')"
                    Database.ExecuteDirect(strSQLStatement)
                Catch ex As Exception
                    Database.Rollback()
                    Throw New Exception("Problem inserting a new index entry." & vbCrLf & "Problem is: " & ex.Message)
                End Try
                Try
                    ' Descending order makes the first row the insert just made, even when the
                    ' title row was added earlier in this save.
                    strSQLStatement = "SELECT IndexId From LIIndexEntry "
                    strSQLStatement = strSQLStatement & "WHERE [ItemId] =" & Str(mDataKeyField) & " "
                    strSQLStatement = strSQLStatement & "ORDER BY [IndexId] Desc"
                    Database.ExecuteToResults(strSQLStatement)
                Catch ex As Exception
                    Database.Rollback()
                    Throw New Exception("Problem retrieving index entry just added for id" & Str(mDataKeyField) & "." & vbCrLf & "Problem is: " & ex.Message)
                End Try
                If Not Database.HasRows Then
                    Database.CloseResults()
                    Database.Rollback()
                    Throw New Exception("Cannot find index entry we just added to the database.")
                End If
                Database.Read()
                anIndex.IndexId = Database.GetInt32(Database.GetOrdinal("IndexId"))
                Database.CloseResults()
            Else
                Dim intLoop2 As Integer
                For intLoop2 = 0 To intRecordCount - 1
                    If aPointerArray(intLoop2).RecordId = anIndex.IndexId Then
                        ' Only the text is compared, and an UPDATE runs only when it differs from
                        ' the stored value.
                        If aPointerArray(intLoop2).DataRead <> anIndex.Text Then
                            ' data has changed, so update
                            Try
                                strSQLStatement = "UPDATE LIIndexEntry "
                                strSQLStatement = strSQLStatement & "SET [IndexEntry] = '" & SQLSafe(anIndex.Text) & "' "
                                strSQLStatement = strSQLStatement & "WHERE [IndexId] =" & Str(anIndex.IndexId)
                                Database.ExecuteDirect(strSQLStatement)
                            Catch ex As Exception
                                Database.Rollback()
                                Throw New Exception("Problem updating index entry id" & Str(anIndex.IndexId) & "." & vbCrLf & "Problem is: " & ex.Message)
                            End Try
                        End If
                        ' The row is marked so the deletion pass keeps it.
                        aPointerArray(intLoop2).RecordProcessed = True
                        Exit For
                    End If
                Next intLoop2
            End If
        Next

        ' Unmarked rows are index entries removed from the list since loading, other than the
        ' title row, so they are deleted.
        For intLoop = 0 To intRecordCount - 1
            If aPointerArray(intLoop).RecordProcessed = False Then
                Try
                    Database.ExecuteDirect("Delete * FROM LIIndexEntry WHERE [IndexId] =" & aPointerArray(intLoop).RecordId)
                Catch ex As Exception
                    Database.Rollback()
                    Throw New Exception("Problem deleting index id" & Str(aPointerArray(intLoop).RecordId) & "." & vbCrLf & "Problem is: " & ex.Message)
                End Try
            End If
        Next

        Catch
            ' Throw rethrows the exception caught here, which already carries the message built by
            ' the inner handler that rolled back.
            If intOriginalKey = 0 Then
                For Each aWebLink As WebLink In mWebLinks
                    aWebLink.LinkId = 0
                Next
                For Each aDocumentLink As DocumentLink In mDocumentLinks
                    aDocumentLink.LinkId = 0
                Next
                For Each anIndex As IndexEntry In mIndexEntries
                    anIndex.IndexId = 0
                Next
            End If
            mDataKeyField = intOriginalKey
            Throw
        End Try

        ' and commit
        Database.Commit()
        ' After the commit, each child item points back to this entry through ContainingEntry.
        For Each anIndex As IndexEntry In mIndexEntries
            anIndex.ContainingEntry() = Me
        Next
        For Each aWebLink As WebLink In mWebLinks
            aWebLink.ContainingEntry = Me
        Next
        For Each aDocumentLink As DocumentLink In mDocumentLinks
            aDocumentLink.ContainingEntry() = Me
        Next

        ' The save is complete, so the entry counts as unchanged, and WhenLastChanged gets the
        ' same " by user" form as a loaded entry.
        mHasChanged = False
        mWhenLastChanged &= " by " & CurrentUser
        ' DataKeyField and WhenAdded are announced because a first save sets both.
        RaiseEvent SearchTermsChanged(Me, New System.EventArgs)
        RaiseEvent WhenLastChangedChanged(Me, New System.EventArgs)
        RaiseEvent DataKeyFieldChanged(Me, New System.EventArgs)
        RaiseEvent WhenAddedChanged(Me, New System.EventArgs)
        RaiseEvent HasChangedChanged(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Parses the text with CDate under the current culture and formats it again with the invariant
    ''' culture, so a current-culture "d MMMM yyyy" date comes out with English month names. Text
    ''' CDate cannot parse throws; IsValid uses IsDate on the same field.
    ''' </summary>
    Private Function SQLDate(ByVal Value As String) As String
        Return CDate(Value).ToString("d MMMM yyyy", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Passes the text through CShort, so "7" returns "7". Text that is not numeric, or lies
    ''' outside the Int16 range, throws.
    ''' </summary>
    Private Function SQLNumber(ByVal Value As String) As String
        Return CShort(Value).ToString("#0")
    End Function

    ''' <summary>
    ''' Merges the title words with the index entry texts. Each index entry is checked against the
    ''' title words from last to first, and the first match decides. If a title word starts with the
    ''' entry's text (identical text included), the entry is dropped. If the entry's text starts
    ''' with a title word, that word is blanked and the entry kept. For example, with title words
    ''' "garden" and "shed", the entry "gard" is dropped, while "sheds" blanks "shed" and stays.
    ''' </summary>
    Private Function BuildSearchTerms(ByVal searchTermsFromTitle() As String) As String()

        Dim tempTermsLoop As Integer
        Dim newAddition As Boolean
        ' The array starts with one empty slot. If no index entry is kept, that empty slot is all
        ' it holds, and the loop below skips it.
        Dim searchTerms(0) As String
        Dim intLoop As Integer
        searchTerms(0) = ""
        intLoop = 0

        For Each thisIndex As IndexEntry In Me.IndexEntries
            newAddition = False
            For tempTermsLoop = searchTermsFromTitle.Length - 1 To 0 Step -1
                If searchTermsFromTitle(tempTermsLoop).StartsWith(thisIndex.Text) Then
                    newAddition = True
                    Exit For
                ElseIf thisIndex.Text.StartsWith(searchTermsFromTitle(tempTermsLoop)) Then
                    ' The array is a reference, so blanking the word here also changes the
                    ' caller's word array.
                    searchTermsFromTitle(tempTermsLoop) = ""
                    newAddition = False
                    Exit For
                End If
            Next
            If Not newAddition Then
                ReDim Preserve searchTerms(intLoop)
                searchTerms(intLoop) = thisIndex.Text
                intLoop = intLoop + 1
            End If
        Next
        ' search items from original title
        ' loop round for each term and then loop round for each index/title
        ' entry - call MergeWordIntoWordList where newFact is each of the
        ' individual search terms as defined in the index entry..

        Dim searchTermList(0) As String

        'initialize to ensure no old data left in arrays
        searchTermList(0) = ""
        ' Non-empty title words are merged first, then the words of each kept index entry, split
        ' on spaces.
        For Each searchTermItem As String In searchTermsFromTitle
            If searchTermItem <> "" Then
                MergeWordIntoWordList(searchTermList, searchTermItem)
            End If
        Next

        Dim wordsArray() As String
        For Each indexItem As String In searchTerms
            If indexItem <> "" Then
                wordsArray = ParseTermsFromString( _
                        indexItem, _
                        " ", _
                        stopListItems, _
                        numberOfStopListItems)
                For Each term As String In wordsArray

                    MergeWordIntoWordList(searchTermList, term)

                Next
            End If
        Next

        Return searchTermList
    End Function

    ''' <summary>
    ''' Deletes index entries, then links, then the entry row, as three separate statements with no
    ''' transaction here, so a failure stops the later deletes. The key is left as it was, and the
    ''' entry is marked unchanged afterwards.
    ''' </summary>
    Public Sub Delete(ByVal Database As liDB)
        Try
            Database.ExecuteDirect("DELETE * FROM LIIndexEntry WHERE [ItemId] =" & Str(mDataKeyField))
        Catch e As Exception
            Throw New Exception("Problem deleting indexes from item" & Str(mDataKeyField) & "." & vbCrLf & "Problem is: " & e.Message)
        End Try
        Try
            Database.ExecuteDirect("DELETE * FROM LILink WHERE [ItemId] =" & Str(mDataKeyField))
        Catch e As Exception
            Throw New Exception("Problem deleting indexes from item" & Str(mDataKeyField) & "." & vbCrLf & "Problem is: " & e.Message)
        End Try
        Try
            Database.ExecuteDirect("DELETE * FROM LIEntry WHERE [ItemId] =" & Str(mDataKeyField))
        Catch e As Exception
            Throw New Exception("Problem deleting item" & Str(mDataKeyField) & "." & vbCrLf & "Problem is: " & e.Message)
        End Try
        mHasChanged = False
        RaiseEvent HasChangedChanged(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Any list change marks the entry changed. Unlike the setters, it raises HasChangedChanged on
    ''' every change, not only the first one after a save.
    ''' </summary>
    Public Sub ChangeInGrid(ByVal sender As Object, _
         ByVal e As System.ComponentModel.ListChangedEventArgs)
        If Not mBeingConstructed Then
            mHasChanged = True
            RaiseEvent HasChangedChanged(Me, New System.EventArgs)
        End If
    End Sub



    ''' <summary>
    ''' Returns the Integer key as text, so an unsaved entry gives "0".
    ''' </summary>
    Public ReadOnly Property DataKeyField() As String
        Get
            DataKeyField = mDataKeyField
        End Get
    End Property

    ''' <summary>
    ''' IsValid depends on the title, so a change also raises IsValidChanged. HasChangedChanged is
    ''' raised only when the entry was not already marked changed.
    ''' </summary>
    Public Property Title() As String
        Get
            Title = mTitle
        End Get
        Set(ByVal Value As String)
            If (mTitle <> Value) Then
                mTitle = Value
                RaiseEvent TitleChanged(Me, New System.EventArgs)
                RaiseEvent IsValidChanged(Me, New System.EventArgs)
                If Not mHasChanged Then
                    mHasChanged = True
                    RaiseEvent HasChangedChanged(Me, New System.EventArgs)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A change also raises IsValidChanged, because IsValid limits the reference to 30 characters.
    ''' </summary>
    Public Property Reference() As String
        Get
            Reference = mReference
        End Get
        Set(ByVal Value As String)
            If (mReference <> Value) Then
                mReference = Value
                RaiseEvent ReferenceChanged(Me, New System.EventArgs)
                RaiseEvent IsValidChanged(Me, New System.EventArgs)
                If Not mHasChanged Then
                    mHasChanged = True
                    RaiseEvent HasChangedChanged(Me, New System.EventArgs)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The text is not checked by IsValid, so no IsValidChanged is raised.
    ''' </summary>
    Public Property Text() As String
        Get
            Text = mText
        End Get
        Set(ByVal Value As String)
            If (mText <> Value) Then
                mText = Value
                RaiseEvent TextChanged(Me, New System.EventArgs)
                If Not mHasChanged Then
                    mHasChanged = True
                    RaiseEvent HasChangedChanged(Me, New System.EventArgs)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only Save recomputes this value, from the title and the index entries.
    ''' </summary>
    Public ReadOnly Property SearchTerms() As String
        Get
            SearchTerms = mSearchTerms
        End Get
    End Property

    ''' <summary>
    ''' Text that IsDate accepts is reformatted as "d MMMM yyyy" in the current culture. Other text
    ''' is kept as typed, which makes IsValid return False.
    ''' </summary>
    Public Property ReviewDate() As String
        Get
            ReviewDate = mReviewDate
        End Get
        Set(ByVal Value As String)
            ' The test uses the raw incoming text, so setting the same date in another format
            ' still raises the change events.
            If (mReviewDate <> Value) Then
                mReviewDate = Value
                If IsDate(mReviewDate) Then mReviewDate = CDate(mReviewDate).ToString("d MMMM yyyy")
                RaiseEvent ReviewDateChanged(Me, New System.EventArgs)
                RaiseEvent IsValidChanged(Me, New System.EventArgs)
                If Not mHasChanged Then
                    mHasChanged = True
                    RaiseEvent HasChangedChanged(Me, New System.EventArgs)
                End If
            End If
        End Set
    End Property

    Public Property HighPopularity() As Boolean
        Get
            HighPopularity = mHighPopularity
        End Get
        Set(ByVal Value As Boolean)
            ' Events for the other two flags are raised even when they were already False.
            If (mHighPopularity <> Value) Then
                mHighPopularity = Value
                RaiseEvent HighPopularityChanged(Me, New System.EventArgs)
                If Not mHasChanged Then
                    mHasChanged = True
                    RaiseEvent HasChangedChanged(Me, New System.EventArgs)
                End If
                ' Setting one popularity flag True clears the other two, which keeps at most one set.
                ' Setting a flag False leaves the others alone, so all three can end up False.
                If mHighPopularity Then
                    mNormalPopularity = False
                    RaiseEvent NormalPopularityChanged(Me, New System.EventArgs)
                    mObscurePopularity = False
                    RaiseEvent ObscurePopularityChanged(Me, New System.EventArgs)
                End If
            End If
        End Set
    End Property

    Public Property NormalPopularity() As Boolean
        Get
            NormalPopularity = mNormalPopularity
        End Get
        Set(ByVal Value As Boolean)
            ' Setting this flag True clears the other two, just as the high popularity setter
            ' does.
            If (mNormalPopularity <> Value) Then
                mNormalPopularity = Value
                RaiseEvent NormalPopularityChanged(Me, New System.EventArgs)
                If Not mHasChanged Then
                    mHasChanged = True
                    RaiseEvent HasChangedChanged(Me, New System.EventArgs)
                End If
                If mNormalPopularity Then
                    mHighPopularity = False
                    RaiseEvent HighPopularityChanged(Me, New System.EventArgs)
                    mObscurePopularity = False
                    RaiseEvent ObscurePopularityChanged(Me, New System.EventArgs)
                End If
            End If
        End Set
    End Property

    Public Property ObscurePopularity() As Boolean
        Get
            ObscurePopularity = mObscurePopularity
        End Get
        Set(ByVal Value As Boolean)
            ' Setting this flag True clears the other two, just as the high popularity setter
            ' does.
            If (mObscurePopularity <> Value) Then
                mObscurePopularity = Value
                RaiseEvent ObscurePopularityChanged(Me, New System.EventArgs)
                If Not mHasChanged Then
                    mHasChanged = True
                    RaiseEvent HasChangedChanged(Me, New System.EventArgs)
                End If
                If mObscurePopularity Then
                    mHighPopularity = False
                    RaiseEvent HighPopularityChanged(Me, New System.EventArgs)
                    mNormalPopularity = False
                    RaiseEvent NormalPopularityChanged(Me, New System.EventArgs)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Empty for an entry that has been neither loaded nor saved.
    ''' </summary>
    Public ReadOnly Property WhenAdded() As String
        Get
            WhenAdded = mWhenAdded
        End Get
    End Property

    Public ReadOnly Property WhenLastChanged() As String
        Get
            WhenLastChanged = mWhenLastChanged
        End Get
    End Property

    ''' <summary>
    ''' Valid means a trimmed title of 1 to 150 characters, a trimmed reference of at most 30, and a
    ''' review date that is either blank or accepted by IsDate. For example, a title of three spaces
    ''' trims to length 0 and fails.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            If Len(Trim(mTitle)) = 0 Then
                Return False
            End If
            If Len(Trim(mTitle)) > 150 Then
                Return False
            End If
            If Len(Trim(mReference)) > 30 Then
                Return False
            End If
            If Trim(mReviewDate) <> "" Then
                If Not IsDate(mReviewDate) Then
                    Return False
                End If
            End If

            Return True
        End Get
    End Property

    Public Property HasChanged() As Boolean
        Get
            HasChanged = mHasChanged
        End Get
        Set(ByVal Value As Boolean)
            ' HasChangedChanged is raised only when the value actually changes.
            If mHasChanged <> Value Then
                mHasChanged = Value
                RaiseEvent HasChangedChanged(Me, New System.EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The same list instance is returned for the life of the entry. Callers edit it directly, and
    ''' ChangeInGrid then marks the entry changed.
    ''' </summary>
    Public ReadOnly Property WebLinks() As WebLinks
        Get
            WebLinks = mWebLinks
        End Get
    End Property

    Public ReadOnly Property DocumentLinks() As DocumentLinks
        Get
            DocumentLinks = mDocumentLinks
        End Get
    End Property

    Public ReadOnly Property IndexEntries() As IndexEntries
        Get
            IndexEntries = mIndexEntries
        End Get
    End Property

End Class

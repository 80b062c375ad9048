' Holds index text entries in a list that data-bound controls can edit, add to and remove from,
' with each insert, removal, replacement and clear reported through ListChanged. Each entry
' supports grid-style editing: BeginEdit snapshots Text, EndEdit commits, and CancelEdit restores
' Text and, for an entry still flagged new, raises RemoveMe. The list subscribes to RemoveMe
' whenever an entry is inserted, so a cancelled new row takes itself out of the list. Property
' changes on an entry set HasChanged on its ContainingEntry when one is assigned, and Error checks
' the trimmed text length.
Imports System.ComponentModel
Public Class IndexEntries
    Inherits System.Collections.CollectionBase
    Implements IBindingList
    Public Event ListChanged As ListChangedEventHandler Implements IBindingList.ListChanged
    Default Public ReadOnly Property Item(ByVal index As Integer) As IndexEntry
        Get
            Return CType(List(index), IndexEntry)
        End Get
    End Property
    Public Sub Add(ByVal IndexEntry As IndexEntry)
        List.Add(IndexEntry)
    End Sub
    Public Sub Remove(ByVal IndexEntry As IndexEntry)
        List.Remove(IndexEntry)
    End Sub
    ''' <summary>
    ''' Target of each entry's RemoveMe event; removing through List runs OnRemoveComplete, which
    ''' raises ItemDeleted so bound controls drop the cancelled row.
    ''' </summary>
    Private Sub RemoveChild(ByVal Child As IndexEntry)
        List.Remove(Child)
    End Sub
    ReadOnly Property SupportsChangeNotification() As Boolean Implements IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property
    ReadOnly Property AllowNew() As Boolean Implements IBindingList.AllowNew
        Get
            Return True
        End Get
    End Property
    ReadOnly Property AllowEdit() As Boolean Implements IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property
    ReadOnly Property AllowRemove() As Boolean Implements IBindingList.AllowRemove
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Called by a binder for a new row: the entry starts with IsNew True, and adding through List
    ''' hooks RemoveMe, so a CancelEdit before EndEdit removes the row again.
    ''' </summary>
    Public Function AddNew() As Object Implements IBindingList.AddNew
        Dim newItem As New IndexEntry
        List.Add(newItem)
        Return newItem
    End Function

    ReadOnly Property SupportsSearching() As Boolean Implements IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property
    ReadOnly Property SupportsSorting() As Boolean Implements IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property
    ReadOnly Property IsSorted() As Boolean Implements IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property
    Public Sub AddIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.AddIndex
    End Sub
    Public Sub ApplySort(ByVal [property] As PropertyDescriptor, ByVal direction As ListSortDirection) Implements IBindingList.ApplySort
    End Sub
    Public Function Find(ByVal [property] As PropertyDescriptor, ByVal key As Object) As Integer Implements IBindingList.Find
    End Function
    Public Sub RemoveIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.RemoveIndex
    End Sub
    Public Sub RemoveSort() Implements IBindingList.RemoveSort
    End Sub
    ReadOnly Property SortDirection() As ListSortDirection Implements IBindingList.SortDirection
        Get
        End Get
    End Property
    ReadOnly Property SortProperty() As PropertyDescriptor Implements IBindingList.SortProperty
        Get
        End Get
    End Property
    ''' <summary>
    ''' Clear reports one Reset rather than one ItemDeleted per entry; the index 0 carries no
    ''' position for a Reset.
    ''' </summary>
    Protected Overrides Sub OnClearComplete()
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        ' Subscribing here rather than in Add covers every insertion path, including AddNew and
        ' inserts made through the IList interface.
        AddHandler CType(value, IndexEntry).RemoveMe, AddressOf RemoveChild
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, index))
    End Sub
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
    End Sub
    Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, index))
    End Sub
End Class
Public Class IndexEntry
    Implements IEditableObject, IDataErrorInfo
    Friend Event RemoveMe(ByVal LineItem As IndexEntry)
    Public Event TextChanged As EventHandler
    Public Event DataKeyFieldChanged As EventHandler

    Dim mDataKeyField As Integer = 0
    Dim mText As String = ""
    Dim mIndexId As Integer = 0
    Dim mIsNew As Boolean = True
    ''' <summary>
    ''' Owning entry, if any; when set, edits to IndexId, DataKeyField and Text flag it with
    ''' HasChanged, and when Nothing only the events report changes.
    ''' </summary>
    Dim mLIEntry As LIEntry = Nothing

    ''' <summary>
    ''' Unlike DataKeyField and Text, setting IndexId flags the owner even when the value is
    ''' unchanged, and raises no event.
    ''' </summary>
    Public Property IndexId() As Integer
        Get
            Return mIndexId
        End Get
        Set(ByVal Value As Integer)
            mIndexId = Value
            If mLIEntry IsNot Nothing Then
                mLIEntry.HasChanged = True
            End If
        End Set
    End Property
    Public Property DataKeyField() As Integer
        Get
            Return mDataKeyField
        End Get
        Set(ByVal Value As Integer)
            If mDataKeyField <> Value Then
                mDataKeyField = Value
                RaiseEvent DataKeyFieldChanged(Me, New EventArgs)
                If mLIEntry IsNot Nothing Then
                    mLIEntry.HasChanged = True
                End If
            End If
        End Set
    End Property
    Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            If mText <> Value Then
                mText = Value
                RaiseEvent TextChanged(Me, New EventArgs)
                If mLIEntry IsNot Nothing Then
                    mLIEntry.HasChanged = True
                End If
            End If
        End Set
    End Property
    Public Property ContainingEntry() As LIEntry
        Get
            Return mLIEntry
        End Get
        Set(ByVal Value As LIEntry)
            mLIEntry = Value
        End Set
    End Property
    Public Property IsNew() As Boolean
        Get
            Return mIsNew
        End Get
        Set(ByVal Value As Boolean)
            mIsNew = Value
        End Set
    End Property
    ''' <summary>
    ''' Edit state for IEditableObject; only Text is snapshotted, so CancelEdit does not restore
    ''' DataKeyField or IndexId.
    ''' </summary>
    Private mEditing As Boolean = False
    Private mOldText As String
    Public Sub BeginEdit() Implements IEditableObject.BeginEdit
        ' The guard keeps the first snapshot when a binder calls BeginEdit again during the same
        ' edit.
        If Not mEditing Then
            mEditing = True
            mOldText = Text
        End If
    End Sub
    Public Sub CancelEdit() Implements IEditableObject.CancelEdit
        mEditing = False
        ' Restoring through the property rather than the field raises TextChanged and flags the
        ' owner when the text had been edited.
        Text = mOldText
        If mIsNew Then
            ' IsNew is cleared before raising RemoveMe, so a second CancelEdit restores text but
            ' does not try to remove the entry again.
            mIsNew = False
            RaiseEvent RemoveMe(Me)
        End If
    End Sub
    Public Sub EndEdit() Implements IEditableObject.EndEdit
        mIsNew = False
        mEditing = False
    End Sub
    ReadOnly Property [Error]() As String Implements IDataErrorInfo.Error
        Get
            ' Length is measured after trimming, so all-blank text counts as empty; text of 151
            ' characters gives a message ending "is 151)", the space coming from the sign position
            ' Str leaves for positive numbers.
            If Len(Trim(Text)) = 0 Then Return "You must enter some index text"
            If Len(Trim(Text)) > 150 Then Return "Index text cannot be more than 150 characters (current length is" & Str(Len(Trim(Text))) & ")"
            Return ""
        End Get
    End Property
    Private ReadOnly Property IDataErrorInfo_Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Return ""
        End Get
    End Property

End Class

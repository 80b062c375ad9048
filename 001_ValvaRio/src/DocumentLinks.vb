''' <summary>
''' Keeps DocumentLink objects in a list that Windows Forms data binding can drive through
''' IBindingList, allowing adding, editing and removing but no sorting, searching or indexing. The
''' CollectionBase completion hooks report each change to the underlying list by raising ListChanged
''' with the matching change type and index. When a link is inserted, it is numbered after the
''' others if its sequence number is zero, and its RemoveMe event is subscribed. As a result, a new
''' grid row that is cancelled removes itself through RemoveChild, which in turn raises ItemDeleted.
''' </summary>
Public Class DocumentLinks
    Inherits CollectionBase
    Implements System.ComponentModel.IBindingList

    Public Event ListChanged As System.ComponentModel.ListChangedEventHandler Implements System.ComponentModel.IBindingList.ListChanged

#Region " Collection Logic "

    Default Public ReadOnly Property Item(ByVal index As Integer) As DocumentLink
        Get
            Return CType(List.Item(index), DocumentLink)
        End Get
    End Property

    Public Sub Add(ByVal DocumentLink As DocumentLink)

        List.Add(DocumentLink)

    End Sub

    Public Sub Remove(ByVal DocumentLink As DocumentLink)

        List.Remove(DocumentLink)

    End Sub

    ''' <summary>
    ''' Handler for DocumentLink.RemoveMe. Going through List.Remove means OnRemoveComplete still
    ''' raises ItemDeleted for the bound controls.
    ''' </summary>
    Private Sub RemoveChild(ByVal Child As DocumentLink)

        List.Remove(Child)

    End Sub
#End Region

    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Called by the bound grid for a new row. The link starts with sequence number "0" and IsNew
    ''' True, so OnInsertComplete gives it a number and a later CancelEdit can take it back out.
    ''' </summary>
    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        Dim child As New DocumentLink()
        List.Add(child)
        Return child

    End Function

    Public ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Indexing, sorting and searching are reported as unsupported above, so these members do
    ''' nothing. As default values, Find returns 0, SortDirection returns Ascending and SortProperty
    ''' returns Nothing.
    ''' </summary>
    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex

    End Sub

    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort

    End Sub

    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find

    End Function

    Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex

    End Sub

    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort

    End Sub

    Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get

        End Get
    End Property

    Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get

        End Get
    End Property

    Protected Overrides Sub OnClearComplete()

        ' Clear removes every item at once, so Reset tells bound controls to reread the whole
        ' list.
        RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.Reset, 0))

    End Sub

    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)

        ' A new link with no sequence number is placed after the existing ones
        Dim largestSequence As Integer = 0
        Dim loop1 As Integer
        Dim intermediate As Integer
        ' Only a link whose sequence number is still zero is renumbered; a link added with its own
        ' number keeps it.
        If List.Item(index).SequenceNumber = 0 Then
            ' The scan includes the new link itself, but its zero cannot raise the maximum. For
            ' example, with existing numbers "10", "25" and "x", largestSequence ends at 25 and
            ' the new link gets "35"; in an otherwise empty list it gets "10".
            For loop1 = 0 To List.Count - 1
                ' Links holding a non-numeric sequence number are skipped.
                If IsNumeric(CType(List.Item(loop1), DocumentLink).SequenceNumber) AndAlso _
                        CInt(CType(List.Item(loop1), DocumentLink).SequenceNumber) > largestSequence Then largestSequence = CInt(CType(List.Item(loop1), DocumentLink).SequenceNumber)
            Next
            ' Setting the number through the property raises SequenceNumberChanged and flags the
            ' link's containing entry if one is set.
            CType(List.Item(index), DocumentLink).SequenceNumber = (largestSequence + 10).ToString
        End If

        Dim child As DocumentLink
        child = CType(value, DocumentLink)
        ' The handler is attached here so links added by either Add or AddNew can remove
        ' themselves when an edit is cancelled.
        AddHandler child.RemoveMe, AddressOf RemoveChild

        ' This is raised after numbering, so bound controls already see the assigned sequence
        ' number for the new row.
        RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemAdded, index))

    End Sub

    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)

        RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemDeleted, index))

    End Sub

    Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)

        RaiseEvent ListChanged(Me, New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemChanged, index))

    End Sub

End Class

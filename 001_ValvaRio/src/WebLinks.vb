' Keeps an ordered collection of WebLink rows and exposes it as a binding list, so a bound grid
' can add, edit and remove links. The CollectionBase completion hooks turn each clear, insert,
' removal and replacement into a ListChanged notification. On insertion, a link still holding
' sequence number 0 is given the current highest number plus 10. The list also subscribes to the
' link's RemoveMe event, so cancelling a new link's first edit removes it again. Sorting and
' searching are reported as unsupported.
Imports System.ComponentModel

Public Class WebLinks
    Inherits CollectionBase
    Implements IBindingList
    ' Events
    Public Event ListChanged(ByVal sender As Object, ByVal e As ComponentModel.ListChangedEventArgs) Implements System.ComponentModel.IBindingList.ListChanged

    Public Sub New()
        MyBase.New()
    End Sub

    ' Readonly property used when the containing user-control's KeyField is changed.
    Default Public ReadOnly Property Item(ByVal index As Integer) As WebLink
        Get
            Return CType(Me.List(index), WebLink)
        End Get
    End Property

    Public Sub Add(ByVal WebLink As WebLink)
        Me.List.Add(WebLink)
    End Sub

    Public Sub Remove(ByVal WebLink As WebLink)
        Me.List.Remove(WebLink)
    End Sub

    ''' <summary>
    ''' Handler attached to each inserted link's RemoveMe; removing through List runs
    ''' OnRemoveComplete, so bound views receive ItemDeleted.
    ''' </summary>
    Private Sub RemoveChild(ByVal Child As WebLink)
        List.Remove(Child)
    End Sub

#Region "CollectionBase overrides"
    Protected Overrides Sub OnClearComplete()
        ' A clear is reported as a single Reset rather than as one deletion per link.
        RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.Reset, 0))
    End Sub

    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, _
                    ByVal value As [Object])
        ' Only links still holding the initial "0" are numbered; a link inserted with its own
        ' number keeps it.
        If Me.List.Item(index).SequenceNumber = 0 Then
            ' Worked example: with existing numbers 10, 20 and "abc", the maximum is 20 and the
            ' new link gets 30; in a list holding only the new link it gets 10.
            Dim intMaxSequenceNumber As Integer = 0
            ' Calculate a new sequence number by examining the existing keys
            For iterator As Integer = 0 To (Me.List.Count - 1)
                ' Links holding a non-numeric sequence number are skipped. The new
                ' link's own 0 never raises the maximum.
                If IsNumeric(CType(Me.List.Item(iterator), WebLink).SequenceNumber) AndAlso _
                        CInt(CType(Me.List.Item(iterator), WebLink).SequenceNumber) > intMaxSequenceNumber Then
                    intMaxSequenceNumber = CType(Me.List.Item(iterator), WebLink).SequenceNumber
                End If
            Next
            ' Assigning through the property raises SequenceNumberChanged and flags the link's
            ' containing entry if one is set.
            CType(Me.List.Item(index), WebLink).SequenceNumber = intMaxSequenceNumber + 10
        End If
        ' Trap events raised by the new WebLink
        AddHandler CType(value, WebLink).RemoveMe, AddressOf Me.RemoveChild
        ' Raised after numbering, so bound views see the assigned number when they handle
        ' ItemAdded.
        RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemAdded, index))
    End Sub

    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, _
        ByVal value As [Object])
        RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemDeleted, index))
    End Sub

    Protected Overrides Sub OnSetComplete(ByVal index As Integer, _
                    ByVal oldValue As [Object], _
                    ByVal newValue As [Object])
        ' Replacing the link at an index is reported as ItemChanged; this path neither numbers the
        ' new link nor subscribes to its RemoveMe.
        RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemChanged, index))
    End Sub
#End Region

#Region "IBindinglist"
    ' Blank definitions as they are required by this interface.  Not relevant for contained collection.
    ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            ' True because the CollectionBase hooks above raise ListChanged for adds, removals,
            ' replacements and clears.
            Return True
        End Get
    End Property
    ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return True
        End Get
    End Property
    ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property
    ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return True
        End Get
    End Property

    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        Dim NewWebLink As New WebLink
        ' Adding through List runs OnInsertComplete, so the returned link already has a sequence
        ' number and the RemoveMe subscription; since it is still new, a CancelEdit on it removes
        ' it again.
        List.Add(NewWebLink)
        Return NewWebLink
    End Function

    ' Blank definitions as they are required by this interface.  Only used for searching.
    ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            ' With searching and sorting reported as unsupported, the index, sort and find members
            ' below have no effect.
            Return False
        End Get
    End Property
    ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property
    ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property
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
    ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
        End Get
    End Property
    ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
        End Get
    End Property
#End Region

End Class

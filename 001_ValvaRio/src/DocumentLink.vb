' Holds one document link (sequence number, address, description, key and id) as a row that a
' bound grid can edit and cancel. The four change-tracked setters raise their own event only when
' the value differs, then flag the containing LIEntry as changed if one is set. BeginEdit
' snapshots the three string fields, CancelEdit restores them through those setters, and EndEdit
' commits by clearing the edit and new flags. A link that is still new when an edit is cancelled
' raises RemoveMe, which DocumentLinks handles by dropping the link from its list.
Imports System.ComponentModel

Public Class DocumentLink
    Implements IEditableObject, IDataErrorInfo

    Event AddressChanged As EventHandler
    Event AddressDescriptionChanged As EventHandler
    Event SequenceNumberChanged As EventHandler
    Event DataKeyFieldChanged As EventHandler
    ''' <summary>
    ''' Friend, so only code in this assembly can subscribe; DocumentLinks hooks this event when the
    ''' link is inserted.
    ''' </summary>
    Friend Event RemoveMe(ByVal DocumentLink As DocumentLink)

#Region " Member Variables "
    ' All the member variables
    Private mDataKeyField As Integer = 0
    ''' <summary>
    ''' Kept as text so it can hold whatever the user typed, and Error checks that it is numeric and
    ''' in range. The "0" default lets DocumentLinks spot a fresh link and number it.
    ''' </summary>
    Private mSequenceNumber As String = "0"
    Private mAddress As String = ""
    Private mAddressDescription As String = ""
    Private mLinkId As Integer = 0
    ''' <summary>
    ''' True from construction until EndEdit or CancelEdit runs; while it is true, a cancel removes
    ''' the link instead of only reverting it.
    ''' </summary>
    Private mIsNew As Boolean = True
    Private mLIEntry As LIEntry = Nothing
#End Region
#Region " Properties "
    ''' <summary>
    ''' Unlike the tracked properties below, setting this raises no event and does not mark the
    ''' containing entry as changed.
    ''' </summary>
    Public Property LinkId() As Integer
        Get
            Return mLinkId
        End Get
        Set(ByVal Value As Integer)
            mLinkId = Value
        End Set
    End Property
    Public Property DataKeyField() As Integer
        Get
            Return mDataKeyField
        End Get
        Set(ByVal Value As Integer)
            ' Because of the inequality test, assigning the same value neither raises the event
            ' nor flags the entry, so rebinding an unchanged value leaves HasChanged alone.
            If mDataKeyField <> Value Then
                mDataKeyField = Value
                ' Fire the event saying the attribute changed
                RaiseEvent DataKeyFieldChanged(Me, New System.EventArgs)
                If Not mLIEntry Is Nothing Then mLIEntry.HasChanged = True
            End If
        End Set
    End Property
    Public Property SequenceNumber() As String
        Get
            Return mSequenceNumber
        End Get
        Set(ByVal Value As String)
            If mSequenceNumber <> Value Then
                mSequenceNumber = Value
                ' Fire the event saying the attribute changed
                RaiseEvent SequenceNumberChanged(Me, New System.EventArgs)
                If Not mLIEntry Is Nothing Then mLIEntry.HasChanged = True
            End If
        End Set
    End Property
    Public Property Address() As String
        Get
            Return mAddress
        End Get
        Set(ByVal Value As String)
            If mAddress <> Value Then
                mAddress = Value
                ' Fire the event saying the attribute changed
                RaiseEvent AddressChanged(Me, New System.EventArgs)
                If Not mLIEntry Is Nothing Then mLIEntry.HasChanged = True
            End If
        End Set
    End Property
    Public Property AddressDescription() As String
        Get
            Return mAddressDescription
        End Get
        Set(ByVal Value As String)
            If mAddressDescription <> Value Then
                mAddressDescription = Value
                ' Fire the event saying the attribute changed
                RaiseEvent AddressDescriptionChanged(Me, New System.EventArgs)
                If Not mLIEntry Is Nothing Then mLIEntry.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting this raises no event; it only decides which entry the other setters flag.
    ''' </summary>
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
#End Region
#Region " IEditableObject Interface "
    Private mEditing As Boolean

    Private mOldSequenceNumber As String
    Private mOldAddress As String
    Private moldAddressDescription As String

    Public Sub BeginEdit() Implements System.ComponentModel.IEditableObject.BeginEdit
        ' Data binding may call BeginEdit again while an edit is open, and this guard keeps the
        ' first snapshot instead of overwriting it with values that are already edited.
        If Not mEditing Then
            mEditing = True
            ' save the original values
            mOldSequenceNumber = SequenceNumber
            mOldAddress = Address
            moldAddressDescription = AddressDescription
        End If
    End Sub

    Public Sub CancelEdit() Implements System.ComponentModel.IEditableObject.CancelEdit
        If mEditing Then
            mEditing = False
            ' restore the original values
            SequenceNumber = mOldSequenceNumber
            Address = mOldAddress
            AddressDescription = moldAddressDescription
        End If
        ' This check runs even when no edit was open, so cancelling a row that was added through
        ' DocumentLinks.AddNew before EndEdit removes it from the list.
        If mIsNew Then
            mIsNew = False
            RaiseEvent RemoveMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' Commits by clearing the flags only. After this, a CancelEdit without a new BeginEdit
    ''' restores nothing and removes nothing.
    ''' </summary>
    Public Sub EndEdit() Implements System.ComponentModel.IEditableObject.EndEdit
        ' If this were a persistable object we
        ' would 'save' here
        mIsNew = False
        mEditing = False
    End Sub
#End Region
#Region " IDataErrorInfo Interface "
    ''' <summary>
    ''' Checks run in order and only the first failure is reported. The sequence number is rounded
    ''' before the range tests, so "-0.4" passes as 0 and "9999.6" fails as 10000. Lengths are
    ''' measured after trimming, so an address of only spaces counts as empty.
    ''' </summary>
    ReadOnly Property [Error]() As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            If Not IsNumeric(Me.SequenceNumber) Then
                Return "You must enter a numeric sequence number"
            ElseIf Math.Round(CDbl(Me.SequenceNumber)) < 0 Then
                Return "You must enter a positive sequence number"
            ElseIf Math.Round(CDbl(Me.SequenceNumber)) > 9999 Then
                Return "You must enter a sequence number less than 10,000"
            ElseIf Len(Trim(Me.Address)) = 0 Then
                Return "You must enter an address"
            ElseIf Len(Trim(Me.Address)) > 255 Then
                Return "Address cannot be more than 255 characters"
            ElseIf Len(Trim(Me.AddressDescription)) = 0 Then
                Return "You must enter an address description"
            ElseIf Len(Trim(Me.AddressDescription)) > 150 Then
                Return "Address description cannot be more than 150 characters"
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty string for every column, so no single cell is flagged and all problems are
    ''' reported through Error.
    ''' </summary>
    Private ReadOnly Property IDataErrorInfo_Item(ByVal columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Return ""
        End Get
    End Property
#End Region

End Class

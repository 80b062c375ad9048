' Holds one web link (a sequence number, an address and its description) as an editable,
' self-validating row for data binding. Each setter acts only on a real change: it raises the
' matching event and flags the containing entry as changed. BeginEdit snapshots three values, and
' CancelEdit writes them back through the setters. A link that is still new asks its owning list
' to drop it when its edit is cancelled. Error checks the sequence, the address and the
' description in that order and reports only the first failure.
Imports System.ComponentModel

Public Class WebLink
    Implements IEditableObject
    Implements IDataErrorInfo
    ' Property variables
    Private mDataKeyField As Integer = 0
    ''' <summary>
    ''' Starts as "0", the value WebLinks treats as unnumbered, so a link inserted without a number
    ''' gets one when it is inserted.
    ''' </summary>
    Private mSequenceNumber As String = "0"
    Private mAddress As String = ""
    Private mAddressDescription As String = ""
    Private mLinkId As Integer = 0
    ''' <summary>
    ''' New links start True; CancelEdit uses this to have the owning list drop a row that was never
    ''' committed.
    ''' </summary>
    Private mIsNew As Boolean = True
    ''' <summary>
    ''' While set, every effective change to the four editable properties flags this entry as
    ''' changed; while Nothing, changes only raise the events.
    ''' </summary>
    Private mLIEntry As LIEntry = Nothing
    ' Events
    Public Event AddressChanged As EventHandler
    Public Event SequenceNumberChanged As EventHandler
    ''' <summary>
    ''' Raised only from CancelEdit on a new link; WebLinks handles it by removing the link from its
    ''' list.
    ''' </summary>
    Friend Event RemoveMe(ByVal WebLink As WebLink)
    Public Sub New()
    End Sub
    Public Event DataKeyFieldChanged As EventHandler
    Public Event AddressDescriptionChanged As EventHandler

    Public Sub Move(ByVal sequenceNumber As Integer)

    End Sub
    ' Properties
    Public Property LinkId() As Integer
        Get
            Return Me.mLinkId
        End Get
        Set(ByVal Value As Integer)
            Me.mLinkId = Value
        End Set
    End Property

    Public Property DataKeyField() As Integer
        Get
            Return Me.mDataKeyField
        End Get
        Set(ByVal Value As Integer)
            ' The setter acts only when the value differs, so assigning the current value raises
            ' no event and leaves the entry's changed flag alone.
            If Me.mDataKeyField <> Value Then
                Me.mDataKeyField = Value
                RaiseEvent DataKeyFieldChanged(Me, New EventArgs())
                If mLIEntry IsNot Nothing Then mLIEntry.HasChanged = True
            End If
        End Set
    End Property

    Public Property SequenceNumber() As String
        Get
            Return Me.mSequenceNumber
        End Get
        Set(ByVal Value As String)
            If Me.mSequenceNumber <> Value Then
                Me.mSequenceNumber = Value
                RaiseEvent SequenceNumberChanged(Me, New EventArgs())
                If mLIEntry IsNot Nothing Then mLIEntry.HasChanged = True
            End If
        End Set
    End Property

    Public Property Address() As String
        Get
            Return Me.mAddress
        End Get
        Set(ByVal Value As String)
            If Me.mAddress <> Value Then
                Me.mAddress = Value
                RaiseEvent AddressChanged(Me, New EventArgs())
                If mLIEntry IsNot Nothing Then mLIEntry.HasChanged = True
            End If
        End Set
    End Property

    Public Property AddressDescription() As String
        Get
            Return Me.mAddressDescription
        End Get
        Set(ByVal Value As String)
            If Me.mAddressDescription <> Value Then
                Me.mAddressDescription = Value
                RaiseEvent AddressDescriptionChanged(Me, New EventArgs())
                If mLIEntry IsNot Nothing Then mLIEntry.HasChanged = True
            End If
        End Set
    End Property

    Public Property ContainingEntry() As LIEntry
        Get
            Return Me.mLIEntry
        End Get
        Set(ByVal Value As LIEntry)
            Me.mLIEntry = Value
        End Set
    End Property

    Public Property IsNew() As Boolean
        Get
            Return Me.mIsNew
        End Get
        Set(ByVal Value As Boolean)
            Me.mIsNew = Value
        End Set
    End Property

    ' IEditableObject code
    Private mEditing As Boolean
    ''' <summary>
    ''' Snapshot taken by BeginEdit and written back by CancelEdit; it covers only SequenceNumber,
    ''' Address and AddressDescription, so LinkId and DataKeyField changes survive a cancel.
    ''' </summary>
    Private mOldSequenceNumber As String
    Private mOldAddress As String
    Private moldAddressDescription As String

    Public Sub BeginEdit() Implements IEditableObject.BeginEdit
        ' The guard keeps a repeated BeginEdit within one edit from overwriting the snapshot with
        ' values that have already been edited.
        If Not mEditing Then
            mEditing = True
            Me.mOldSequenceNumber = Me.SequenceNumber
            Me.mOldAddress = Me.Address
            Me.moldAddressDescription = Me.AddressDescription
        End If
    End Sub

    Public Sub CancelEdit() Implements IEditableObject.CancelEdit
        If mEditing Then
            mEditing = False
            ' Restoring through the property setters rather than the fields raises the change
            ' events and flags the containing entry for each value that actually reverts.
            Me.SequenceNumber = Me.mOldSequenceNumber
            Me.Address = Me.mOldAddress
            Me.AddressDescription = Me.moldAddressDescription
        End If
        ' Runs whether or not an edit was in progress; the flag is cleared before RemoveMe is
        ' raised, so a second cancel won't try to remove the link again.
        If mIsNew Then
            mIsNew = False
            RaiseEvent RemoveMe(Me)
        End If
    End Sub

    Public Sub EndEdit() Implements IEditableObject.EndEdit
        ' A committed link is no longer new, so a later CancelEdit neither removes it nor
        ' restores its values.
        mIsNew = False
        mEditing = False
    End Sub

    ' Validation
    ReadOnly Property [Error]() As String _
           Implements IDataErrorInfo.Error

        Get
            ' An empty result means every check passed.
            If Not IsNumeric(SequenceNumber) Then
                Return "You must enter a numeric sequence number"
            ElseIf Math.Round(CDbl(SequenceNumber)) < 0 Then
                Return "You must enter a positive sequence number"
            ElseIf Math.Round(CDbl(SequenceNumber)) > 9999 Then
                Return "You must enter a sequence number less than 10,000"
            End If

            ' Leading and trailing spaces don't count toward the required check or the
            ' 255-character limit.
            Dim strAddress = Trim(Me.Address)
            If Len(strAddress) = 0 Then
                ' Do the required validation
                Return "You must enter an address"
            ElseIf Len(strAddress) > 255 Then
                ' Do the length validation
                Return "Address cannot be more than 255 characters"
            ElseIf strAddress.ToUpper.StartsWith("SOLNETIX") OrElse strAddress.ToUpper.StartsWith("HTTP://SOLNETIX") Then
                ' Check that the internal link is pointing to a particular record
                Dim strTemp As String
                Dim intTemp As Object
                intTemp = strAddress.ToUpper.IndexOf("SOLNETIX") + 8
                ' An address that is only the prefix has nothing after it to check.
                If intTemp >= strAddress.Length Then
                    Return "Internal link is missing its database reference or search parameter."
                Else
                    strTemp = strAddress.Substring(intTemp)
                    ' The text after the prefix must be "?" followed by at least one character, or
                    ' a numeric reference; for example "42" and "?x" pass, while "?" alone and
                    ' "x1" fail.
                    If strTemp.StartsWith("?") Then
                        If strTemp.Length = 1 Then
                            Return "Internal link is missing its search parameter."
                        End If
                    ElseIf Not IsNumeric(strTemp) Then
                        Return "Internal link has a non-numeric database reference"
                    End If
                End If
            End If

            ' Checked only once the sequence number and the address have passed; the description
            ' is trimmed before both the required check and the 150-character limit.
            If Len(Trim(AddressDescription)) = 0 Then
                ' Do the required validation
                Return "You must enter an address description"
            ElseIf Len(Trim(AddressDescription)) > 150 Then
                ' Do the length validation
                Return "Address description cannot be more than 150 characters"
            End If
            Return ""
        End Get

    End Property

    Private ReadOnly Property Item(ByVal columnName As [String]) As [String] _
           Implements IDataErrorInfo.Item
        Get
            Return ""
        End Get
    End Property

End Class

''' <summary>
''' The entry ids found by the last search, in order, and the one on screen. Position is 1-based
''' and 0 when there are no results; Item is 0-based. Every change raises all the events, so the
''' position label and the bound buttons follow.
''' </summary>
Public Class SearchResults
    Private ReadOnly ids As New List(Of Integer)
    Private mPosition As Integer = 0

    Public Event PositionChanged As EventHandler
    Public Event NumberOfResultsChanged As EventHandler
    Public Event NotAtBeginningChanged As EventHandler
    Public Event NotAtEndChanged As EventHandler
    Public Event IsNotEmptyChanged As EventHandler

    Public Sub Clear()
        ids.Clear()
        mPosition = 0
        Changed()
    End Sub

    Public Sub Add(ByVal itemId As Integer)
        ids.Add(itemId)
        If mPosition = 0 Then mPosition = 1
        Changed()
    End Sub

    ''' <summary>Removes the current id; the next one (or the new last) becomes current.</summary>
    Public Sub DeleteCurrent()
        ids.RemoveAt(mPosition - 1)
        If mPosition > ids.Count Then mPosition = ids.Count
        Changed()
    End Sub

    Public Property Position() As Integer
        Get
            Return mPosition
        End Get
        Set(ByVal Value As Integer)
            mPosition = Value
            Changed()
        End Set
    End Property

    Public ReadOnly Property NumberOfResults() As Integer
        Get
            Return ids.Count
        End Get
    End Property

    Public ReadOnly Property CurrentItemId() As Integer
        Get
            Return ids(mPosition - 1)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Integer
        Get
            Return ids(index)
        End Get
    End Property

    Public ReadOnly Property IsNotEmpty() As Boolean
        Get
            Return ids.Count > 0
        End Get
    End Property

    Public ReadOnly Property NotAtBeginning() As Boolean
        Get
            Return mPosition > 1
        End Get
    End Property

    Public ReadOnly Property NotAtEnd() As Boolean
        Get
            Return mPosition < ids.Count
        End Get
    End Property

    Private Sub Changed()
        RaiseEvent PositionChanged(Me, EventArgs.Empty)
        RaiseEvent NumberOfResultsChanged(Me, EventArgs.Empty)
        RaiseEvent NotAtBeginningChanged(Me, EventArgs.Empty)
        RaiseEvent NotAtEndChanged(Me, EventArgs.Empty)
        RaiseEvent IsNotEmptyChanged(Me, EventArgs.Empty)
    End Sub
End Class

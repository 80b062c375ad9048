''' <summary>A frame of the page shown, with its script window, so that its script errors can be handled.</summary>
Public Class DocumentFrame
    Public URL As String
    Public Window As Object
End Class

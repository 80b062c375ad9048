Option Strict On
Option Explicit On
''' <summary>
''' Asks which users to maintain, again after each edit: Yes for the maintenance users (LIUser), No
''' for the web users (LIWebUser), Cancel to quit.
''' </summary>
Public Class SelectType

    Public Sub New()
        InitializeComponent()
    End Sub

End Class

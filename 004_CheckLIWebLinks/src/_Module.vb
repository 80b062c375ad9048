''' <summary>
''' Holds the version text of the program, as one public module field.
''' </summary>
Module _Module

    Public versionNumber As String = "v4.0"

End Module

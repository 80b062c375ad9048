''' <summary>
''' Holds the program's version label as one public module-level string.
''' </summary>
Module _Module

    Public versionNumber As String = "v3.0"

End Module

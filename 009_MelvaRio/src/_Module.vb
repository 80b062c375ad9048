''' <summary>
''' Module-level shared state: a version string plus initially empty database name and directory.
''' </summary>
Module _Module

    Public versionNumber As String = "v3.0"
    Public lastVersionNumberRetrieved As String = ""
    Public databaseName As String = ""
    Public databaseDirectory As String = ""

End Module

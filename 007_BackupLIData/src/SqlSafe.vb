''' <summary>
''' Shared by BackupLIData and ValvaRio, which both build SQL text with literal values.
''' </summary>
Module SqlText

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a '...' SQL literal.
    ''' </summary>
    Public Function SqlSafe(ByVal text As String) As String
        Return text.Replace("'", "''")
    End Function

End Module

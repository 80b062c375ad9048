''' <summary>
''' What one of the configurable search pane buttons does (from softButtonA/B or searchPrefix in the
''' control file), and whether it is flashing to show new entries.
''' </summary>
Public Structure SoftButton
    Dim Action As String
    Dim Parameter As String
    Dim Caption As String
    Dim NumberOfDaysForNew As Integer
    Dim Flashes As Boolean
End Structure

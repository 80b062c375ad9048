''' <summary>
''' Settings shared by the viewer's forms: the zoom of the search pane (slider step and factor) and
''' the one scale dialog.
''' </summary>
Module _Module
    ''' <summary>Slider step 0-60 of the scale dialog; the factor is 1 + step / 60.</summary>
    Public currentScale As Integer = 0
    Public currentScaleFactor As Double = 1.0#
    Public frmFormScaler As FormScaler
End Module

''' <summary>The mouse hook procedure that SetWindowsHookEx calls.</summary>
Public Delegate Function CallBack(ByVal nCode As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer

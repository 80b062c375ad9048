''' <summary>
''' Progress window that UpdateLocalCopy shows modelessly, rewriting its labProgress text before
''' each step.
''' </summary>
Public Class ShowUpdateProgress

End Class

Partial Class Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents labVersion As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnRepair As System.Windows.Forms.Button
    Friend WithEvents btnCheck As System.Windows.Forms.Button
    Friend WithEvents txtItemText As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents txtSearchTerms As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnRecent As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnUpdated As VbPowerPack.ImageButton
    Friend WithEvents btnScale As VbPowerPack.ImageButton
    Friend WithEvents rbHighPopularity As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents rbNormalPopularity As System.Windows.Forms.RadioButton
    Friend WithEvents rbObscurePopularity As System.Windows.Forms.RadioButton
    Friend WithEvents grpSortOrder As System.Windows.Forms.GroupBox
    Friend WithEvents rbLatestFirst As System.Windows.Forms.RadioButton
    Friend WithEvents rbAlphabetic As System.Windows.Forms.RadioButton
    Friend WithEvents btnIndex As System.Windows.Forms.Button
    Friend WithEvents timerPreventSleep As System.Windows.Forms.Timer
End Class

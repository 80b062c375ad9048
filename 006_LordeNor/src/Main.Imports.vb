#Region " Imports "

Imports System
Imports System.ComponentModel
Imports LordeNor.Constants
Imports LordeNor.LanguageRes
Imports LordeNor.CustomMessageBox

#End Region

Partial Public Class Main
	Inherits System.Windows.Forms.Form

#Region " WinForms Designer "

#End Region


End Class

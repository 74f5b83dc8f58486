Imports Microsoft.Win32
Imports Tutor.EnvirVarParser
Imports Tutor.PridelioLogger

Partial Public Class frmPreferencies
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class

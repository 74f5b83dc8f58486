Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.ServiceProcess
Imports Tutor.Shared.Web
Imports ScreenTransfer.ULGroupController
Imports ScreenTransfer
Imports Tutor.toplevel

Partial Public Class frmAppView
    Inherits System.Windows.Forms.Form

End Class

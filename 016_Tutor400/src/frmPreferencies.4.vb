' Stops the form from closing while thumbnail resizing is still in progress, and shows a status
' message instead.
Imports Tutor400.Tutor
Imports Logger.BLogger
Imports System
Imports System.Data.SqlClient
Imports CmdButton
Imports System.Windows.Forms
Imports Tutor400.modBlueMsg
Imports System.Threading
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Binary
Imports Tutor400.modConst

Partial Public Class frmPreferencies
    Inherits System.Windows.Forms.Form

#Region "Events"
    Private Sub frmPreferencies_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' An enabled tmrThumbnail is taken to mean resizing is still running.
        If tmrThumbnail.Enabled Then
            WriteStatus(LOCAL.Text("PREFS_STATUS_NOCLOSE_THUMBS", "Cannot close while rezising thumbnails!"), True, True)
            ' Cancelling the close keeps the form open until the timer has been stopped.
            e.Cancel = True
            Exit Sub
        End If
    End Sub


#End Region 'Events

End Class

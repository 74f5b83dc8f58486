' Holds the system test form's shared session and student fields, its constructor, and its
' disposal, which releases the form's component container before the base form cleans up.
Imports STM.NetLib
Imports System.ServiceModel
Imports Microsoft.Win32
Imports System.Threading
Imports STMCmdButton.ServerRes
Imports STMCmdButton
Imports GUICommon.ServerRes
Imports GUICommon.Enums
Imports System.Data.SqlClient
Imports Pridelio.GUICommon
Imports ICSharpCode.SharpZipLib.Zip
Imports System.ServiceProcess
Imports System.Net.Sockets


Partial Public Class frmSystemTest
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

#Region "DECLARATIONS"

    ''' <summary>
    ''' The session state begins as Terminated.
    ''' </summary>
    Dim m_iActState As SessionStates = SessionStates.Terminated

    Dim sStuds As New SortedList(Of String, clsUser)

    Dim MonitorViewTestStudents As New System.Collections.SortedList

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit dispose, when disposing is true; the base
        ' Dispose still always runs.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

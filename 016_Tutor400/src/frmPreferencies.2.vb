' Declares part of a Windows Forms dialog: two sorted lists, a set of buttons and a checkbox whose
' events can be handled, two integer state values, a list of expandable controls, and the form's
' construction and disposal. The constructor builds the layout through InitializeComponent, and
' Dispose releases the components container before the base form cleans up.
Partial Public Class frmPreferencies
    Inherits System.Windows.Forms.Form

    Private m_slstLanguages As New System.Collections.SortedList
    Private m_slstThumbObjects As New System.Collections.SortedList
    Friend WithEvents btnRefreshLicense As New System.Windows.Forms.Button
    Friend WithEvents btnTutor As New CmdButton.CmdButton
    Friend WithEvents btnLogin As New CmdButton.CmdButton
    Friend WithEvents btnSettings As New CmdButton.CmdButton
    Friend WithEvents btnLiveStream As New CmdButton.CmdButton
    Friend WithEvents btnSystem As New CmdButton.CmdButton
    Friend WithEvents btnClose As New CmdButton.CmdButton
    Friend WithEvents btnTutorsDirectory As New System.Windows.Forms.Button
    Friend WithEvents btnServerAddress As New System.Windows.Forms.Button
    Friend WithEvents chkSaveDefLang As New System.Windows.Forms.CheckBox
    Friend WithEvents btnStreamersRefresh As New CmdButton.CmdButton
    Friend WithEvents btnStreamServerAdd As New CmdButton.CmdButton
    Friend WithEvents btnStreamServerRemove As New CmdButton.CmdButton
    Friend WithEvents btnStreamServerEdit As New CmdButton.CmdButton
    Friend WithEvents btnStreamServerSelect As New CmdButton.CmdButton
    Friend WithEvents btnStreamServerDeselect As New CmdButton.CmdButton
    Friend WithEvents btnVideoCardConfig As New CmdButton.CmdButton
    Private VS As New VistaSecurity
    ''' <summary>
    ''' COLLAPSED and EXPANDED are plain instance fields, not constants, holding the two state
    ''' values 0 and 1.
    ''' </summary>
    Private COLLAPSED As Integer = 0
    Private EXPANDED As Integer = 1
    Private ExpandControls As New System.Collections.ArrayList

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The base form is constructed before InitializeComponent runs, so the child controls are
    ''' added to a form that already exists.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit Dispose call; when disposing is False,
        ' managed objects are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region


End Class

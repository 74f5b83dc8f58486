Imports Pridelio.STM.Base
Imports Pridelio.STM.CoreObjects
Imports Pridelio.STM.CoreObjects.AppConnector
Imports Pridelio.STM.CoreConnector
Imports Pridelio.Tutor400.Model
Imports Pridelio.STCRCore.Constants
Imports Pridelio.STM.Logger
Imports Pridelio.GUICustomMsg
Imports Pridelio.STM.CRDManager
Imports CustomActivityLogic

Partial Public Class frmAppView
    Inherits System.Windows.Forms.Form

#Region "Local Objects"

    ''' <summary>
    ''' Created with the form, so the list starts empty rather than Nothing.
    ''' </summary>
    Private m_listNotifications As New List(Of String)
#End Region 'Local Objects


#Region "Main Menu Items"


#Region "Declaration"

#Region "Variables"

    ''' <summary>
    ''' WithEvents lets this timer's Tick be bound by a Handles clause.
    ''' </summary>
    Private WithEvents tmrMenuRestore As New System.Windows.Forms.Timer

#End Region 'Variables



#End Region 'Declaration


#End Region 'Main Menu Items




    'Corridor Staff Labels
    Private WithEvents tmrCorridorLabelFlasher As New System.Windows.Forms.Timer
    Dim CorridorFlashCount As Integer = 6


    'Corridor Notification Labels
    Dim m_sLastHilight As String = ""
    Private WithEvents tmrCorridorLabelRestore As New System.Windows.Forms.Timer


    'Attendance
    Private WithEvents tmrRunOnceCheck As New System.Windows.Forms.Timer


    'Rubberband drawing
    Private m_rectRubberBand As New Drawing.Rectangle

    'Background notifiation icon


    Public Sub New()
        InitializeComponent()
        ' The form's controls already exist when this form is handed to the model as its View.
        APPMODEL.View = Me
        Model = APPMODEL
    End Sub

    ''' <summary>
    ''' MyBase.Dispose runs last and on both paths, so the base form always gets its cleanup
    ''' whatever the disposing flag.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' Own objects are released only on an explicit Dispose, after the designer components;
            ' when disposing is False, only the base class cleanup runs.
            DisposeOwnObjects()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

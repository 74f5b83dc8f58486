''' <summary>
''' Holds the student selection state and owns a lazily created view, raising an event on every
''' assignment of the state. Initialize creates the view once, links it back to this model and then
''' initializes it; Dispose releases it.
''' </summary>
Public Class clsClassroomControlsModel
    Implements IDisposable

    Private m_oView As clsClassroomControlsView
    Private m_StudSelectionState As BrandPridelio.TutorCommon.StudSelectionState

    Friend Event StudentSelectionStateChanged()

    Public Property StudentSelectionState() As BrandPridelio.TutorCommon.StudSelectionState
        Get
            Return m_StudSelectionState
        End Get
        Set(ByVal value As BrandPridelio.TutorCommon.StudSelectionState)
            m_StudSelectionState = value
            RaiseEvent StudentSelectionStateChanged()
        End Set
    End Property

    Friend ReadOnly Property View() As clsClassroomControlsView
        Get
            Return m_oView
        End Get
    End Property
    Friend Sub Initialize()
        ' Repeated calls keep the existing view.
        If m_oView Is Nothing Then
            m_oView = New clsClassroomControlsView
            ' The back-reference is set before the view's Initialize runs.
            m_oView.Model = Me
            m_oView.Initialize()
        End If
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' If Initialize never ran, there is no view to release.
            If Not m_oView Is Nothing Then
                m_oView.Dispose()
            End If
        End If
    End Sub
End Class

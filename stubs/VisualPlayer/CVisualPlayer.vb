' Stand-in for the visual player library (VisualPlayer.CVisualPlayer): the windows that show a
' media file's video, images, texts, subtitles and HTML exercise beside the tutor's main window.
' No window is drawn here: it keeps its owner, the player it drives, its settings and the
' annotations it is handed, so the tutor's calls run.
Imports NCommon

Namespace VisualPlayer

    Public Enum VisualPlayerProperty
        pHasVideoCutpointEnabled
        pHasImageCutpointEnabled
        pHasTextCutpointEnabled
        pHtml
        pHtmlName
        pVideoTeaserText
        pExerciseCloseQuery
        pHeight
    End Enum

    Public Class PlayerAnnotationEventArgs
        Inherits EventArgs

        Public ReadOnly Property Type As TAnnotationCallType
        Public ReadOnly Property Annotation As IPlayerAnnotation

        Public Sub New(ByVal a_Type As TAnnotationCallType, ByVal a_Annotation As IPlayerAnnotation)
            Type = a_Type
            Annotation = a_Annotation
        End Sub
    End Class

    Public Class CVisualPlayer
        Implements IDisposable

        Private ReadOnly m_Properties As New Dictionary(Of VisualPlayerProperty, Object)
        Private ReadOnly m_Annotations As New Dictionary(Of Integer, IPlayerAnnotation)
        Private m_Owner As System.Windows.Forms.Form

        Public Property PlayerInterface As STM.OperationInterfaces.IPlayerOperations
        Public Property DockWindows As Boolean
        Public Property ShowTeaser As Boolean

        Public Sub Open(ByVal a_Owner As System.Windows.Forms.Form)
            m_Owner = a_Owner
        End Sub

        Public Sub SetProperty(ByVal a_Property As VisualPlayerProperty, ByVal a_Value As String)
            m_Properties(a_Property) = a_Value
        End Sub

        Public Sub SetPropertyBool(ByVal a_Property As VisualPlayerProperty, ByVal a_Value As Boolean)
            m_Properties(a_Property) = a_Value
        End Sub

        ''' <summary>A shown annotation is kept until it is hidden or the player is reset.</summary>
        Public Sub HandleAnnotations(ByVal e As PlayerAnnotationEventArgs)
            If e.Annotation Is Nothing Then Return
            If e.Type = TAnnotationCallType.EVideoFrameShow Then
                m_Annotations(e.Annotation.iId) = e.Annotation
            Else
                m_Annotations.Remove(e.Annotation.iId)
            End If
        End Sub

        Public Sub Reset()
            m_Properties.Clear()
            m_Annotations.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Reset()
            m_Owner = Nothing
            PlayerInterface = Nothing
        End Sub

    End Class

End Namespace

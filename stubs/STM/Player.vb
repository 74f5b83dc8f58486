' Stand-in for the state manager's player operations (STM.OperationInterfaces.IPlayerOperations):
' the calls a session player takes, and player requests to workstations, which are recorded as
' states on their target. There is no audio device: the local player keeps its property values
' and plays nothing.
Imports STM.Enums
Imports STM.Events
Imports STM.Objects

Namespace STM.OperationInterfaces

    Public Interface IPlayerOperations
        ReadOnly Property Events As IPlayerEvents
        Sub DisablePauseBookmarks()
        Sub EnablePauseBookmark(ByVal star As Long, ByVal [end] As Long)
        Sub EventCall(ByVal a_EventCall As NCommon.TEventCall, ByRef a_Error As NCommon.TError, ByVal a_Props As UInt32)
        Sub GetBookmarkPosition(ByVal bookmark As Integer, ByRef position As Long)
        Sub GetGraphData(ByRef a_GraphData As NCommon.TGraphData)
        Sub GetPropertyInt(ByVal a_Type As NCommon.TProperty, ByRef a_iValue As Long, ByVal a_Props As UInt32)
        Sub GetPropertyString(ByVal a_Type As NCommon.TProperty, ByRef a_strValue As String, ByVal a_Props As UInt32)
        Sub GetStudentTrackGraphData(ByRef a_GraphData As NCommon.TGraphData)
        Sub PropertyInit()
        Sub SetPropertyAnnotation(ByVal a_Type As NCommon.TProperty, ByVal a_Annotation As NCommon.IPlayerAnnotation, ByVal a_Props As UInt32)
        Sub SetPropertyInt(ByVal a_Type As NCommon.TProperty, ByVal a_iValue As Long, ByVal a_Props As UInt32)
        Sub SetPropertyString(ByVal a_Type As NCommon.TProperty, ByVal a_strValue As String, ByVal a_Props As UInt32)
        ''' <summary>Sends a player command to the players of the target's workstations.</summary>
        Function EventCall(ByVal a_pClassRoom As IClassRoom, ByVal a_pDestination As IItem, ByVal a_EventCall As NCommon.TEventCall) As Boolean
        Function SetProperties(ByVal a_pClassRoom As IClassRoom, ByVal a_pDestination As IItem, ByVal a_pProperties As IPropertyBag) As Boolean
        ''' <summary>The audio source that a local player plays through; False when there is none.</summary>
        Function GetCMCObject(ByRef cmc As NCommon.IExternalAudioSource) As Boolean
        Function GetAnnotations() As List(Of NCommon.IPlayerAnnotation)
        Function GetPropertyContainer() As UInt32
    End Interface

End Namespace

Namespace STM

    Friend Class PlayerOperations
        Inherits Operations
        Implements OperationInterfaces.IPlayerOperations

        ''' <summary>The state a player command to a workstation is recorded as.</summary>
        Friend Const EVENT_CALL As String = "Player/EventCall"

        Private ReadOnly m_Properties As New Dictionary(Of NCommon.TProperty, Object)

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        Public ReadOnly Property Events As IPlayerEvents Implements OperationInterfaces.IPlayerOperations.Events
            Get
                Return Ev
            End Get
        End Property

        Public Function EventCall(ByVal a_pClassRoom As IClassRoom, ByVal a_pDestination As IItem, ByVal a_EventCall As NCommon.TEventCall) As Boolean Implements OperationInterfaces.IPlayerOperations.EventCall
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pDestination, Item)
            If room Is Nothing OrElse target Is Nothing Then Return False
            Manager.SetState(room, target, EVENT_CALL, a_EventCall, StateOperation.Set)
            Return True
        End Function

        Public Function SetProperties(ByVal a_pClassRoom As IClassRoom, ByVal a_pDestination As IItem, ByVal a_pProperties As IPropertyBag) As Boolean Implements OperationInterfaces.IPlayerOperations.SetProperties
            Return Manager.CommonOperations.SetState(a_pClassRoom, a_pDestination, TryCast(a_pProperties, PropertyBag))
        End Function

        Public Function GetCMCObject(ByRef cmc As NCommon.IExternalAudioSource) As Boolean Implements OperationInterfaces.IPlayerOperations.GetCMCObject
            cmc = Nothing
            Return False
        End Function

        Public Sub EventCall(ByVal a_EventCall As NCommon.TEventCall, ByRef a_Error As NCommon.TError, ByVal a_Props As UInteger) Implements OperationInterfaces.IPlayerOperations.EventCall
        End Sub

        Public Sub GetPropertyInt(ByVal a_Type As NCommon.TProperty, ByRef a_iValue As Long, ByVal a_Props As UInteger) Implements OperationInterfaces.IPlayerOperations.GetPropertyInt
            Dim value As Object = Nothing
            If m_Properties.TryGetValue(a_Type, value) Then a_iValue = CLng(value)
        End Sub

        Public Sub SetPropertyInt(ByVal a_Type As NCommon.TProperty, ByVal a_iValue As Long, ByVal a_Props As UInteger) Implements OperationInterfaces.IPlayerOperations.SetPropertyInt
            m_Properties(a_Type) = a_iValue
        End Sub

        Public Sub GetPropertyString(ByVal a_Type As NCommon.TProperty, ByRef a_strValue As String, ByVal a_Props As UInteger) Implements OperationInterfaces.IPlayerOperations.GetPropertyString
            Dim value As Object = Nothing
            If m_Properties.TryGetValue(a_Type, value) Then a_strValue = CStr(value)
        End Sub

        Public Sub SetPropertyString(ByVal a_Type As NCommon.TProperty, ByVal a_strValue As String, ByVal a_Props As UInteger) Implements OperationInterfaces.IPlayerOperations.SetPropertyString
            m_Properties(a_Type) = a_strValue
        End Sub

        Public Sub SetPropertyAnnotation(ByVal a_Type As NCommon.TProperty, ByVal a_Annotation As NCommon.IPlayerAnnotation, ByVal a_Props As UInteger) Implements OperationInterfaces.IPlayerOperations.SetPropertyAnnotation
            m_Properties(a_Type) = a_Annotation
        End Sub

        Public Sub PropertyInit() Implements OperationInterfaces.IPlayerOperations.PropertyInit
            m_Properties.Clear()
        End Sub

        Public Sub DisablePauseBookmarks() Implements OperationInterfaces.IPlayerOperations.DisablePauseBookmarks
        End Sub

        Public Sub EnablePauseBookmark(ByVal star As Long, ByVal [end] As Long) Implements OperationInterfaces.IPlayerOperations.EnablePauseBookmark
        End Sub

        Public Sub GetBookmarkPosition(ByVal bookmark As Integer, ByRef position As Long) Implements OperationInterfaces.IPlayerOperations.GetBookmarkPosition
        End Sub

        Public Sub GetGraphData(ByRef a_GraphData As NCommon.TGraphData) Implements OperationInterfaces.IPlayerOperations.GetGraphData
        End Sub

        Public Sub GetStudentTrackGraphData(ByRef a_GraphData As NCommon.TGraphData) Implements OperationInterfaces.IPlayerOperations.GetStudentTrackGraphData
        End Sub

        Public Function GetAnnotations() As List(Of NCommon.IPlayerAnnotation) Implements OperationInterfaces.IPlayerOperations.GetAnnotations
            Return New List(Of NCommon.IPlayerAnnotation)
        End Function

        Public Function GetPropertyContainer() As UInteger Implements OperationInterfaces.IPlayerOperations.GetPropertyContainer
            Return 0
        End Function

    End Class

End Namespace

' Contract for wrapping an IItem: exposes its identifier and lets callers read, set or remove
' named properties, with Boolean results.
Imports STM.Objects
Public Interface iSTMItem
    ReadOnly Property STMItem As IItem
    ReadOnly Property Identifier As String
    Function GetSTMProperty(sPropertyName As String) As Object
    ''' <summary>
    ''' The bUserInherit default is True here but False in SetSTMProperty.
    ''' </summary>
    Function RemoveSTMProperty(sPropertyName As String, Optional bUserInherit As Boolean = True) As Boolean
    Function SetSTMProperty(sPropertyName As String, Value As Object, Optional bUserInherit As Boolean = False, Optional bVisibleToAll As Boolean = False) As Boolean
End Interface

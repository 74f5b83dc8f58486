''' <summary>
''' What every session shows of itself: its label.
''' </summary>
Public Interface iSessionBasic
    Property Label As String
End Interface

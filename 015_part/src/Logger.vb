Public NotInheritable Class Logger
#Region "Events"
  Public Delegate Sub MessageHandler(ByVal message As String)
  Public Event MessageOut As MessageHandler
#End Region

#Region "private methods"

#Region "Message Handling"
  Private Sub FireMessage(ByVal message As String, ByVal toLog As Boolean)
    Trace.WriteLine("StudyConfig: " & message)
    If toLog Then
      ' RaiseEvent does nothing when no handler is attached, so no check is needed.
      RaiseEvent MessageOut(message)
    End If
  End Sub


#End Region

#End Region

End Class

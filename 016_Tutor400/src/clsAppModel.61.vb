''' <summary>The model's event for the sessions of an activity that are not class sessions.</summary>
Partial Public Class clsAppModel

    ''' <summary>
    ''' Called by the state manager controller when a session that is neither a class session nor
    ''' a group (the delegates' discussion of conference interpreting) is created or removed.
    ''' </summary>
    Friend Sub RaiseSTSSessionChanged(ByVal a_pSession As STM.Objects.ISession, ByVal a_StateOperation As STM.Enums.StateOperation)
        RaiseEvent STSSessionChanged(a_pSession, a_StateOperation)
    End Sub

End Class

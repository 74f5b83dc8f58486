Imports System.Collections.Generic

Namespace RoundTableLogic

    ''' <summary>One workstation taking part in a round-table conference.</summary>
    Public Class Participant

        Private ReadOnly m_oUser As Object

        ''' <param name="oUser">The participant's state-manager user.</param>
        Public Sub New(ByVal oUser As Object)
            m_oUser = oUser
        End Sub

        Public ReadOnly Property User() As Object
            Get
                Return m_oUser
            End Get
        End Property

        ''' <summary>Two participants are the same when they stand for the same user.</summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim other As Participant = TryCast(obj, Participant)
            Return other IsNot Nothing AndAlso Object.Equals(m_oUser, other.m_oUser)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(m_oUser Is Nothing, 0, m_oUser.GetHashCode())
        End Function

    End Class

    ''' <summary>A round-table conference: the students who talk together, under a name shown on their icons.</summary>
    Public Class Conference

        Public GuiName As String
        Public ReadOnly Participants As New List(Of Participant)

    End Class

End Namespace

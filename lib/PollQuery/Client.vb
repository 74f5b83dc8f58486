Imports System.Drawing

Namespace PollQuery

    ''' <summary>
    ''' The classroom poll (voting) client on the state manager it is given. The tutor makes one, as
    ''' the master, once its classroom is set up, and disposes it when leaving the classroom.
    ''' </summary>
    Public Class Client
        Implements IDisposable

        Private m_oStateManager As Object
        Private ReadOnly m_bMaster As Boolean
        Private ReadOnly m_pLocation As Point

        Public Sub New(ByVal oStateManager As Object, ByVal bMaster As Boolean, ByVal pLocation As Point)
            m_oStateManager = oStateManager
            m_bMaster = bMaster
            m_pLocation = pLocation
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_oStateManager = Nothing
        End Sub

    End Class

End Namespace

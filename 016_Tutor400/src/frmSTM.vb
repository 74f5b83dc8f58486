' Shows the state manager's classrooms as a tree and lets the user set or remove a state entry on
' a selected classroom, session or user. Each classroom node holds its state entries, then its
' sessions (each with their states and users), then the classroom's own users, and every user
' carries its own states. Selecting a node while the change-property box is checked turns the
' node's path and value into a property name and value in a floating group box. Apply sends that
' pair through the common operations and schedules a rebuild through a one-shot timer. The group
' box can be dragged within the client area and accepts dropped text as the value.
Imports System.Windows.Forms
Imports System.Drawing

Imports STM
Imports STM.Objects
Imports STM.Enums

Public Class frmSTM
    Inherits System.Windows.Forms.Form

    Private Sub frmSTM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateStatuses()
        gbProperty.BackColor = BRAND.CLASSROOM_BACK_COLOR
        gbProperty.Text = chkChangeProperty.Text

        Me.AllowDrop = True
        gbProperty.AllowDrop = True
        txtValue.AllowDrop = True
    End Sub

    ''' <summary>
    ''' Tag of the last selected node, which is the classroom, session or user object that Apply
    ''' writes to; only AfterSelect assigns it.
    ''' </summary>
    Dim m_oClickedObject As Object
    Dim m_oClickedNode As TreeNode
    ''' <summary>
    ''' Cursor position inside the group box at the left press, used to keep the grab point under
    ''' the cursor while dragging.
    ''' </summary>
    Dim m_pMoveOffset As Point
    Dim m_bMoving As Boolean

    Private Sub frmSTM_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        APPVIEW.BringToFront()
    End Sub

    ''' <summary>
    ''' Defers a rebuild by arming the timer, whose Tick disables it again, so each call causes one
    ''' rebuild after iDelay milliseconds.
    ''' </summary>
    Private Sub UpdateStatuses(ByVal iDelay As Integer)
        tmrUpdateView.Interval = iDelay
        tmrUpdateView.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from scratch, so previous expansion and selection are lost; an
    ''' exception during the walk is shown in a message box and leaves the tree partly built.
    ''' </summary>
    Private Sub UpdateStatuses()
        Dim _ClassRooms As IClassRoomList = MySTM.Statemanager.Interface.ClassRoomListInterface
        Try
            tView.Nodes.Clear()
            For i As Integer = 0 To _ClassRooms.Count - 1
                ' The state and session lists are looked up by this name, while the node's text
                ' and tag come from the index lookup, so both lookups must resolve to the same
                ' classroom.
                Dim _key As String = _ClassRooms.GetClassRoomInterface(i).Name

                Dim _RoomNode As New TreeNode
                _RoomNode.Text = _ClassRooms.GetClassRoomInterface(i).ToString
                ' The node tag holds the classroom object itself; AfterSelect uses it as the edit
                ' target and strips its text from the node path.
                _RoomNode.Tag = _ClassRooms.GetClassRoomInterface(i)
                _RoomNode.ForeColor = Color.White
                _RoomNode.BackColor = Color.DarkGray
                tView.Nodes.Add(_RoomNode)

                Dim m_rStatesList As IStateList = _ClassRooms.GetClassRoomInterface(_key).StateListInterface
                FillObjectPropertiesToView(m_rStatesList, _RoomNode, _ClassRooms.GetClassRoomInterface(i))

                'Check sessions for the classroom
                Dim m_rSessions As ISessionList = _ClassRooms.GetClassRoomInterface(_key).SessionListInterface
                ' Sessions are added under the room node before the classroom's users, and each
                ' session is collapsed after filling so that only the room level opens on Expand.
                For j As Integer = 0 To m_rSessions.Count - 1
                    Dim _AddedSession As ISession = m_rSessions.GetSessionInterface(j)

                    Dim m_rSessionNode As New TreeNode
                    m_rSessionNode.ForeColor = Color.DarkGray
                    m_rSessionNode.Text = _AddedSession.ToString
                    m_rSessionNode.Tag = _AddedSession
                    _RoomNode.Nodes.Add(m_rSessionNode)

                    'Add statelist of the session
                    m_rStatesList = _AddedSession.StateListInterface
                    FillObjectPropertiesToView(m_rStatesList, m_rSessionNode, _AddedSession)

                    'Add users belongs to the session
                    Dim m_rUsers As IUserList = _AddedSession.UserListInterface
                    For k As Integer = 0 To m_rUsers.Count - 1
                        Dim _SessionUser As IUser = m_rUsers.GetUserInterface(k)
                        Dim _AddedUserNode As New TreeNode
                        ' Teachers are shown in steel blue and everyone else in sky blue, the same
                        ' scheme used for classroom users below.
                        If _SessionUser.Type = UserType.Teacher Then
                            _AddedUserNode.ForeColor = Color.SteelBlue
                        Else
                            _AddedUserNode.ForeColor = Color.SkyBlue
                        End If
                        _AddedUserNode.Text = _SessionUser.ToString
                        _AddedUserNode.Tag = _SessionUser
                        m_rSessionNode.Nodes.Add(_AddedUserNode)

                        'Add states belongs to each session's user
                        Dim m_rUserState As IStateList = _SessionUser.StateListInterface
                        FillObjectPropertiesToView(m_rUserState, _AddedUserNode, _SessionUser)
                    Next

                    'Collapse session
                    m_rSessionNode.Collapse()

                Next

                'Add users belongs to the classroom
                Dim m_rSummaryUsers As IUserList = _ClassRooms.GetClassRoomInterface(i).UserListInterface
                ' The classroom's own user list is walked separately from the session users, so a
                ' user present in both gets a node in each place.
                For j As Integer = 0 To m_rSummaryUsers.Count - 1
                    Dim _AddedUser As IUser = m_rSummaryUsers.GetUserInterface(j)

                    Dim _AddedUserNode As New TreeNode

                    If _AddedUser.Type = UserType.Teacher Then
                        _AddedUserNode.ForeColor = Color.SteelBlue
                    Else
                        _AddedUserNode.ForeColor = Color.SkyBlue
                    End If
                    _AddedUserNode.Text = _AddedUser.ToString
                    _AddedUserNode.Tag = _AddedUser
                    _RoomNode.Nodes.Add(_AddedUserNode)

                    'Add states belongs to each classroom user
                    Dim m_rUserState As IStateList = _AddedUser.StateListInterface
                    FillObjectPropertiesToView(m_rUserState, _AddedUserNode, _AddedUser)
                Next

                'Expand whole classroom tree
                _RoomNode.Expand()
            Next

            If Not m_oClickedNode Is Nothing Then m_oClickedNode.Expand()
        Catch exp As Exception
            MessageBox.Show(exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one child node per state entry and recurses into nested lists; every state node is
    ''' tagged with the owning root object, not the entry, so selecting any depth resolves to that
    ''' classroom, session or user. An entry without a value shows only its type name, and its
    ''' children come from the sublist found by that name, or by index when the name lookup returns
    ''' Nothing.
    ''' </summary>
    Private Sub FillObjectPropertiesToView(ByVal StateList As IStateList, ByVal Node As TreeNode, ByVal oRootObject As Object)
        For j As Integer = 0 To StateList.Count - 1
            ' The type's text is both the node label and the key used to look up a nested list.
            Dim _StateListItemText As String = StateList.GetStateListInterface(j).Type.ToString
            If StateList.GetStateListInterface(j).Value Is Nothing Then
                Dim _AddedStateItemNode As New TreeNode
                _AddedStateItemNode.Text = _StateListItemText
                _AddedStateItemNode.Tag = oRootObject
                Node.Nodes.Add(_AddedStateItemNode)

                Dim m_rStates As IStateList = StateList.GetStateListInterface(_StateListItemText)
                If Not m_rStates Is Nothing Then
                    FillObjectPropertiesToView(m_rStates, _AddedStateItemNode, oRootObject)
                Else
                    m_rStates = StateList.GetStateListInterface(j)
                    If Not m_rStates Is Nothing Then
                        FillObjectPropertiesToView(m_rStates, _AddedStateItemNode, oRootObject)
                    End If
                End If
            Else
                Dim _State As IStateList = StateList.GetStateListInterface(_StateListItemText)
                Dim _Value As String = StateList.GetStateListInterface(j).Value.ToString
                Dim _ItemText As String
                ' The value is shown only when a sublist with this name exists and is empty: type
                ' "Score" with value 7 and an empty "Score" sublist gives "Score = 7", while a
                ' missing sublist gives just "Score".
                If Not _State Is Nothing AndAlso _State.Count = 0 Then
                    _ItemText = String.Format("{0} = {1}", _StateListItemText, _Value)
                Else
                    _ItemText = _StateListItemText
                End If
                Dim _AddedStateItemNode As New TreeNode
                _AddedStateItemNode.Text = _ItemText
                _AddedStateItemNode.Tag = oRootObject
                Node.Nodes.Add(_AddedStateItemNode)

                If Not _State Is Nothing Then
                    FillObjectPropertiesToView(_State, _AddedStateItemNode, oRootObject)
                End If

            End If
        Next
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        If m_oClickedObject Is Nothing Then Exit Sub
        ' Compares the runtime type with String's type, so a tag that is a string is rejected.
        If m_oClickedObject.GetType Is "a".GetType Then Exit Sub
        If txtPropName.Text.Trim.Length = 0 Then Exit Sub

        Dim _Item As IItem = DirectCast(m_oClickedObject, IItem)

        Try
            ' The bag carries one pair: the trimmed slash-separated name from AfterSelect and the
            ' value exactly as typed.
            Dim _pb As New PropertyBag
            _pb.SetProperty(txtPropName.Text.Trim, txtValue.Text)
            ' The remove radio chooses RemoveState; otherwise SetState is sent with the entry
            ' marked visible to all. Both calls address MySTM.Classroom together with the selected
            ' item.
            If rbRemoveProp.Checked Then
                MySTM.Statemanager.CommonOperations.RemoveState(MySTM.Classroom, _Item, _pb)
            Else
                _pb.VisibleToAll = True
                MySTM.Statemanager.CommonOperations.SetState(MySTM.Classroom, _Item, _pb)
            End If

            ' Rebuilds after 500 ms rather than at once, through the timer.
            UpdateStatuses(500)
        Catch ex As Exception
            ' Failures are flagged on APPMODEL and passed to LogException instead of being shown
            ' in a message box.
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        UpdateStatuses()
    End Sub

    Private Sub btnCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapse.Click
        tView.CollapseAll()
    End Sub

    Private Sub btnExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpand.Click
        ' Layout is suspended around the full expansion, then the first root is scrolled into
        ' view; the count check avoids indexing an empty tree.
        tView.SuspendLayout()
        tView.ExpandAll()
        If tView.Nodes.Count > 0 Then tView.Nodes.Item(0).EnsureVisible()
        tView.ResumeLayout()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Only hides the editor; the clicked object and text boxes keep their contents.
        gbProperty.Visible = False
    End Sub

    Private Sub tView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tView.AfterSelect
        ' Selection fills the editor only while the change-property box is checked.
        If Not chkChangeProperty.Checked Then Exit Sub

        Dim _Node As TreeNode = e.Node
        If _Node.Tag Is Nothing Then
            gbProperty.Visible = False
            Exit Sub
        End If

        Try
            Dim sRelativeNodePath As String
            Dim sPath As String = ""
            Dim sValue As String = ""
            ' FullPath joins node texts with backslashes; removing the classroom text and then the
            ' owner's text leaves the state path. For "Room1\UserA\Activities\Score = 7", where
            ' the classroom text is "Room1" and the tag text is "UserA", this yields
            ' "Activities\Score = 7".
            sRelativeNodePath = _Node.FullPath.Replace(MySTM.Classroom.ToString, "")
            ' Each removal leaves a leading separator behind, and it is trimmed here.
            sRelativeNodePath = sRelativeNodePath.TrimStart("\"c, ControlChars.NullChar)
            sRelativeNodePath = sRelativeNodePath.Replace(_Node.Tag.ToString, "")
            sRelativeNodePath = sRelativeNodePath.TrimStart("\"c, ControlChars.NullChar)

            Dim iTempIndex As Integer
            ' Node text has the form "name = value", so the value starts three characters after the
            ' first " = " and the path ends just before it. For "Activities\APExam\UserID = 42", " = "
            ' sits at 24, giving value "42" and path "Activities\APExam\UserID".
            iTempIndex = sRelativeNodePath.IndexOf(" = ")
            If iTempIndex >= 0 Then
                sValue = sRelativeNodePath.Remove(0, iTempIndex + 3)
                sPath = sRelativeNodePath.Remove(iTempIndex)
            Else
                ' Without " = " the whole remaining path becomes the name and the value stays
                ' empty; selecting an owner node itself leaves both empty.
                If sRelativeNodePath.Length > 0 Then
                    sPath = sRelativeNodePath
                End If
            End If

            ' Converts the tree separator into the slash-separated property name that Apply sends.
            sPath = sPath.Replace("\", "/")

            m_oClickedObject = _Node.Tag
            lblTarget.Text = _Node.Tag.ToString
            txtPropName.Text = sPath
            txtValue.Text = sValue
            gbProperty.Visible = True
            btnApply.Enabled = True
        Catch ex As Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
        End Try
    End Sub

    Private Sub gbProperty_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gbProperty.MouseDown
        ' Only the left button starts a drag; the press point inside the box is the offset kept
        ' during the move.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_pMoveOffset.X = e.X
            m_pMoveOffset.Y = e.Y
            m_bMoving = True
        End If
    End Sub

    Private Sub gbProperty_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gbProperty.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left And m_bMoving Then
            Dim _TopLeft As New Point

            ' New position = old position + cursor movement: box Left 100, pressed at X 10, cursor
            ' now at X 30 gives 100 + 30 - 10 = 120.
            _TopLeft.X = gbProperty.Left + e.X - m_pMoveOffset.X
            _TopLeft.Y = gbProperty.Top + e.Y - m_pMoveOffset.Y

            ' A move is applied only if the whole box stays inside the client area; otherwise that
            ' step is ignored and the box stays where it was.
            If (_TopLeft.X >= 0) And (_TopLeft.X <= (Me.ClientSize.Width - gbProperty.Width)) And (_TopLeft.Y >= 0) And (_TopLeft.Y <= (Me.ClientSize.Height - gbProperty.Height)) Then
                gbProperty.Location = _TopLeft
            End If
        End If
    End Sub

    Private Sub gbProperty_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gbProperty.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_bMoving = False
        End If
    End Sub

    Private Sub tmrUpdateView_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdateView.Tick
        ' Disabling first makes the timer fire once per UpdateStatuses(iDelay) call.
        tmrUpdateView.Enabled = False
        UpdateStatuses()
    End Sub

    ''' <summary>
    ''' Strips double quotes from both ends of dropped text, so "abc" in quotes becomes abc;
    ''' consecutive quotes at either end are all removed.
    ''' </summary>
    Private Sub txtValue_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtValue.DragDrop
        If e.Data.GetDataPresent(DataFormats.Text) Then
            Dim _s As String = CStr(e.Data.GetData(DataFormats.Text))
            txtValue.Text = _s.TrimEnd(""""c)
            txtValue.Text = txtValue.Text.TrimStart(""""c)
        End If
    End Sub

    Private Sub txtValue_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtValue.DragEnter
        ' Only text data is accepted, as a copy; any other drag shows no drop effect.
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

End Class

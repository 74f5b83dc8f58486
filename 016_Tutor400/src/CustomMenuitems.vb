Public Class OwnerDrawMenu
    Implements IDisposable

    ''' <summary>
    ''' One drawing record per added menu item, held boxed in MenuItems. Changing a copy never
    ''' updates the stored record.
    ''' </summary>
    Private Structure LocalMenuItem
        Public MenuItemNumber As Integer
        Public MenuItem As MenuItem
        Public Icon As Icon
        Public IconRectangle As Rectangle
        Public TextLeft As Integer
        Public TextTopPosition As Integer
        Public Font As Font
        Public TextColor As Color
        Public Height As Integer
        Public Width As Integer
        Public IsSeperator As Boolean
        Public CheckIcon As Icon
    End Structure
    Private MenuItems As New ArrayList
    Private defFont As Font = SystemInformation.MenuFont
    Private defTextColor As Color = SystemColors.MenuText
    Private Const NORMALITEMHEIGHT As Integer = 20
    Private Const SEPITEMHEIGHT As Integer = 12
    Private Const EXTRAWIDTH As Integer = 30
    Private Const ICONSIZE16 As Integer = 16
    Public Sub New()
        'empty!
    End Sub
    Public Sub New(ByVal Font As Font)
        'to pick up the default font...
        If Not Font Is Nothing Then
            Me.defFont = Font
            ' A font larger than 12 points is replaced by the same face and style at 12
            ' points. For example, 14pt becomes 12pt.
            If Me.defFont.Size > 12 Then
                Me.defFont = New Font(Me.defFont.Name, 12, defFont.Style)
            End If
        End If
    End Sub
    Public Sub New(ByVal TextColor As Color)
        'to supply default color...
        Me.defTextColor = TextColor
    End Sub
    Public Sub New(ByVal Font As Font, ByVal TextColor As Color)
        'to pick up the default font and default color...
        If Not Font Is Nothing Then
            ' When Font is Nothing, the color is ignored too and both keep their system
            ' defaults.
            Me.defTextColor = TextColor
            Me.defFont = Font
            If Me.defFont.Size > 12 Then
                Me.defFont = New Font(Me.defFont.Name, 12, defFont.Style)
            End If
        End If
    End Sub
    ''' <summary>
    ''' dispose of al required resources
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Private Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Dim LI As LocalMenuItem

            ' The fonts, icons and check icons passed to Add are disposed here, so this class
            ' takes ownership of them.
            For Each o As Object In MenuItems
                LI = CType(o, LocalMenuItem)
                If Not LI.Font Is Nothing Then
                    LI.Font.Dispose()
                End If
                If Not (LI.MenuItem Is Nothing) Then
                    LI.MenuItem = Nothing
                End If

                If Not LI.Icon Is Nothing Then
                    LI.Icon.Dispose()
                    LI.Icon = Nothing
                End If
                If Not LI.CheckIcon Is Nothing Then
                    LI.CheckIcon.Dispose()
                    LI.CheckIcon = Nothing
                End If
                LI = Nothing
            Next

            MenuItems.Clear()

            ' The default font is disposed as well, so the menu must not be drawn after
            ' Dispose.
            If Not defFont Is Nothing Then defFont.Dispose()

        End If
    End Sub

#Region "IDisposable Members"
    ''' <summary>
    ''' disposal routine
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Finalization is suppressed because all cleanup runs here.
        Dispose(True)
        ' Take yourself off the Finalization queue to prevent finalization code for this 
        ' object from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Add a menuitem to teh owner draw menu...
    ''' </summary>
    ''' <param name="MenuItem">An item of the Menu.MenuItems collection</param>
    ''' <param name="Icon">Icon to draw at left side of</param>
    ''' <param name="MenuItemNumber">Current menuitem collection index of the MenuItems collection</param>
    ''' <param name="IsSeparator">Is this item a Seperator</param>
    ''' <param name="CheckIcon">Icon to overlay on the Icon when that item is checked...</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal MenuItem As MenuItem, ByVal Icon As Icon, _
    ByVal MenuItemNumber As Integer, ByVal IsSeparator As Boolean, ByVal CheckIcon As Icon)

        Add(MenuItem, Icon, MenuItemNumber, IsSeparator, defFont, defTextColor, CheckIcon)
    End Sub

    ''' <summary>
    ''' Add a menuitem to teh owner draw menu...
    ''' </summary>
    ''' <param name="MenuItem">An item of the Menu.MenuItems collection</param>
    ''' <param name="Icon">Icon to draw at left side of</param>
    ''' <param name="MenuItemNumber">Current menuitem collection index of the MenuItems collection</param>
    ''' <param name="IsSeperator">Is this item a Seperator</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal MenuItem As MenuItem, ByVal Icon As Icon, _
    ByVal MenuItemNumber As Integer, ByVal IsSeperator As Boolean)

        Add(MenuItem, Icon, MenuItemNumber, IsSeperator, defFont, defTextColor, Nothing)
    End Sub
    ''' <summary>
    ''' Add a menuitem to teh owner draw menu...
    ''' </summary>
    ''' <param name="MenuItem">An item of the Menu.MenuItems collection</param>
    ''' <param name="Icon">Icon to draw at left side of</param>
    ''' <param name="MenuItemNumber">Current menuitem collection index of the MenuItems collection</param>
    ''' <param name="IsSeperator">Is this item a Seperator</param>
    ''' <param name="Font">custom font</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal MenuItem As MenuItem, ByVal Icon As Icon, _
    ByVal MenuItemNumber As Integer, ByVal IsSeperator As Boolean, _
    ByVal Font As Font)
        Add(MenuItem, Icon, MenuItemNumber, IsSeperator, Font, defTextColor, Nothing)
    End Sub
    ''' <summary>
    ''' Add a menuitem to teh owner draw menu...
    ''' </summary>
    ''' <param name="MenuItem">An item of the Menu.MenuItems collection</param>
    ''' <param name="Icon">Icon to draw at left side of</param>
    ''' <param name="MenuItemNumber">Current menuitem collection index of the MenuItems collection</param>
    ''' <param name="IsSeperator">Is this item a Seperator</param>
    ''' <param name="Font">custom font</param>
    ''' <param name="TextColor">text color</param>
    ''' <param name="CheckIcon">Icon to overlay on the Icon when that item is checked...</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal MenuItem As MenuItem, ByVal Icon As Icon, _
    ByVal MenuItemNumber As Integer, ByVal IsSeperator As Boolean, _
    ByVal Font As Font, ByVal TextColor As Color, _
    ByVal CheckIcon As Icon)
        Static TopPos As Integer
        Static LeftPos As Integer
        Static PrevIsSeperator As Boolean
        ' Set Ownerdraw to true.  We don't want to handle
        ' the paint event of the parent menu.
        If Not MenuItem Is Nothing Then
            Dim LI As New LocalMenuItem

            LI = Nothing
            If MenuItemNumber = 0 Then 'start of Menu
                LeftPos = 2
                TopPos = 0
            Else
                ' CInt is needed because IIf returns Object, and IIf evaluates both branches.
                TopPos += CInt(IIf(PrevIsSeperator, SEPITEMHEIGHT, NORMALITEMHEIGHT))
                LeftPos = 2
            End If
            PrevIsSeperator = IsSeperator

            'assume rectangle to draw icon in...(16x16)
            Dim IconRect As Rectangle
            If IsSeperator Then
                ' Positions persist across calls on this instance, so items must be added in
                ' menu order, with MenuItemNumber 0 starting each menu again. The step added
                ' is chosen by the previous item added: 12 if it was a separator, otherwise 20.
                IconRect = New Rectangle(LeftPos, TopPos, ICONSIZE16, ICONSIZE16)
            Else
                ' Non-separator icons sit 2 pixels lower, which centres the 16-pixel icon in a
                ' 20-pixel row: (20 - 16) / 2 = 2.
                IconRect = New Rectangle(LeftPos, TopPos + 2, ICONSIZE16, ICONSIZE16)
            End If

            MenuItem.OwnerDraw = True

            LI.MenuItemNumber = MenuItemNumber
            LI.Font = Font
            LI.MenuItem = MenuItem
            LI.Icon = Icon
            ' Text starts after the icon plus a 2-pixel gap: 2 + 16 + 2 = 20.
            LI.TextLeft = LeftPos + ICONSIZE16 + 2
            LI.TextTopPosition = TopPos
            LI.IconRectangle = IconRect
            LI.TextColor = TextColor
            LI.IsSeperator = IsSeperator
            LI.CheckIcon = CheckIcon

            'add to collection
            MenuItems.Add(LI)

            ' Handlers are attached on every Add and never removed in this class.
            AddHandler MenuItem.DrawItem, AddressOf Me.DrawItemHandler
            AddHandler MenuItem.MeasureItem, AddressOf Me.MesaureItemHandler
        End If

    End Sub
    ''' <summary>
    ''' this proc really executes drawing on graphics object
    ''' </summary>
    ''' <param name="LI"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DoDraw(ByVal LI As LocalMenuItem, ByRef e As DrawItemEventArgs)
        Dim g As Graphics = e.Graphics
        Dim bIsSeperatorDone As Boolean
        ' The state check below uses a bitwise And because DrawItemState combines several
        ' flags.
        Dim s As SizeF = e.Graphics.MeasureString(LI.MenuItem.Text, Me.defFont)
        ' Centres the text in a 20-pixel row. For a text height of 15 the text starts 2.5
        ' pixels below the row top. The height comes from the default font, even when the item
        ' has its own font.
        Dim pt As New PointF(LI.TextLeft, LI.TextTopPosition + (NORMALITEMHEIGHT - s.Height) / 2)

        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            'what we need t do is color it with a highlight color(the color us determined by the windows look...
            Dim rSelectedMenuItem As New Rectangle(0, CInt(pt.Y), e.Bounds.Width, CInt(s.Height))
            Dim brSelect As New SolidBrush(SystemColors.Highlight)
            'change the text color to a contrast text color so it is clearly visible
            LI.TextColor = SystemColors.HighlightText
            e.Graphics.FillRectangle(brSelect, rSelectedMenuItem)
            brSelect.Dispose()
        ElseIf Not LI.IsSeperator Then
            'fill rest with backcolor too so all looks the same!??
            Dim rMenu As New Rectangle(0, CInt(pt.Y), e.Bounds.Width, CInt(s.Height))
            Dim brMenu As New SolidBrush(SystemColors.Menu)

            e.Graphics.FillRectangle(brMenu, rMenu)
            brMenu.Dispose()
        End If

        If LI.IsSeperator Then
            'draw line
            Using p As New Pen(LI.TextColor, 1)
                g.DrawLine(p, pt.X, pt.Y + 11, pt.X + LI.Width + EXTRAWIDTH, pt.Y + 11)
            End Using
            bIsSeperatorDone = True
        End If
        If Not bIsSeperatorDone Then
            ' A checked item shows the CheckIcon in place of the normal icon. When no
            ' CheckIcon was given, a checked item shows no icon at all.
            If (e.State And DrawItemState.Checked) = DrawItemState.Checked Then
                If Not LI.CheckIcon Is Nothing Then
                    Using ic As New Icon(LI.CheckIcon, ICONSIZE16, ICONSIZE16)
                        g.DrawIcon(ic, LI.IconRectangle)
                    End Using
                End If
            Else
                If Not LI.Icon Is Nothing Then
                    Using ic As New Icon(LI.Icon, ICONSIZE16, ICONSIZE16)
                        g.DrawIcon(ic, LI.IconRectangle)
                    End Using
                End If
            End If
            If LI.MenuItem.Enabled Then
                ' Every "&" is stripped, including a doubled "&&", so mnemonic markers are not
                ' shown as text.
                Using br As New SolidBrush(LI.TextColor)
                    g.DrawString(s:=Replace(LI.MenuItem.Text, "&", ""), font:=LI.Font, _
                    brush:=br, point:=pt)
                End Using
            Else
                Using br As New SolidBrush(SystemColors.GrayText)
                    g.DrawString(s:=Replace(LI.MenuItem.Text, "&", ""), font:=LI.Font, _
                    brush:=br, point:=pt)
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' this proc defines text extends in teh graphics object
    ''' we need to do this first in order to set up the rectangle
    ''' that holds the icon
    ''' </summary>
    ''' <param name="LI"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DoMeasure(ByVal LI As LocalMenuItem, ByRef e As MeasureItemEventArgs)
        ' Only the text before the first comma is measured. Text without a comma is measured
        ' whole.
        Dim toks() As String = LI.MenuItem.Text.Split(","c)
        Dim s As SizeF = e.Graphics.MeasureString(toks(0).Replace("&", ""), LI.Font)
        ' Adds 30 pixels to the text width, for example 70 + 30 = 100.
        e.ItemWidth = CInt(s.Width + EXTRAWIDTH)
        ' Separator height is chosen by the text "-", not by the IsSeperator flag given to
        ' Add.
        If LI.MenuItem.Text = "-" Then
            e.ItemHeight = SEPITEMHEIGHT
        Else
            e.ItemHeight = NORMALITEMHEIGHT
        End If
        'store in record for easy use later
        LI.Height = e.ItemHeight
        LI.Width = e.ItemWidth
        For i As Integer = 0 To MenuItems.Count - 1
            If CType(MenuItems(i), LocalMenuItem).MenuItem Is LI.MenuItem Then
                MenuItems(i) = LI
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' drawitem event handler
    ''' </summary>
    ''' <param name="sender">sedner of the event</param>
    ''' <param name="e">custom draw item eventargs passed in</param>
    ''' <remarks></remarks>
    Private Sub DrawItemHandler(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim LI As LocalMenuItem

        ' This is a linear search by reference and the first match wins. Adding the same
        ' MenuItem twice attaches the handlers twice.
        For Each o As Object In MenuItems
            LI = CType(o, LocalMenuItem)
            If LI.MenuItem Is sender Then
                Me.DoDraw(LI, e)
                Exit For
            End If
        Next o

    End Sub

    Private Sub MesaureItemHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        Dim LI As LocalMenuItem

        For Each o As Object In MenuItems
            LI = CType(o, LocalMenuItem)
            If LI.MenuItem Is sender Then
                Me.DoMeasure(LI, e)
                Exit For
            End If
        Next o

    End Sub

End Class

''' <summary>
''' Constructing this class immediately starts a thread that opens the given file or document.
''' </summary>
Public Class clsProcessStarter

    Private m_iSleepBeforeStarting As Integer
    Private m_sStartThis As String
    Private threadOpenThis As System.Threading.Thread

    Public Sub New(ByVal sStartThis As String)
        m_sStartThis = sStartThis
        m_iSleepBeforeStarting = 0 'immediately
        CreateThread()
    End Sub

    Public Sub New(ByVal sStartThis As String, ByVal iSleepBeforeStarting As Integer)
        m_sStartThis = sStartThis
        m_iSleepBeforeStarting = iSleepBeforeStarting
        CreateThread()
    End Sub

    Private Sub CreateThread()
        threadOpenThis = New Threading.Thread(AddressOf ProcessStart)
        ' The thread is not marked as background, so it keeps the process alive until the
        ' start attempt has finished.
        threadOpenThis.Priority = Threading.ThreadPriority.Highest
        threadOpenThis.Start()
    End Sub

    Private Sub ProcessStart()

        Dim oPsi As New ProcessStartInfo

        If m_iSleepBeforeStarting > 0 Then
            ' The delay is in milliseconds. Zero or a negative value starts at once.
            Threading.Thread.Sleep(m_iSleepBeforeStarting)
        End If

        ' The "Open" verb lets a document open in its associated application.
        oPsi.Verb = "Open"
        oPsi.WindowStyle = ProcessWindowStyle.Normal
        oPsi.FileName = m_sStartThis

        Try
            ' Only these two exception types are caught. Any other exception ends this thread
            ' unhandled.
            Process.Start(oPsi)
        Catch insoExc As InvalidOperationException
            APPMODEL.OwnExceptionHandling = True
            LogException(insoExc)
        Catch exWin32 As System.ComponentModel.Win32Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(exWin32)
        End Try

    End Sub
End Class

''' <summary>
''' These are plain edge fields. Nothing enforces Left &lt;= Right or Top &lt;= Bottom.
''' </summary>
Public Class clsRectangleArea
    Public Top As Integer
    Public Left As Integer
    Public Right As Integer
    Public Bottom As Integer
End Class

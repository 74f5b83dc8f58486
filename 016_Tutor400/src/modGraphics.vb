Imports System.Drawing
Imports System.Drawing.Drawing2D

Module modGraphics
    ''' <summary>
    ''' Create a rounded graphics path.
    ''' </summary>
    ''' 
    ''' <param name="rect">A rectangle.</param>
    ''' <param name="radius">The radius of the rounded corners.</param>
    ''' 
    ''' <returns>A rounded graphics path.</returns>
    ''' 
    Function CreateRoundedGraphicsPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
        ' The returned path is disposable and belongs to the caller.
        Dim path As GraphicsPath = New GraphicsPath

        ' Zero gives a plain rectangle, and a negative radius throws below.
        If radius = 0 Then
            ' No corners.
            path.AddRectangle(rect)
            path.CloseFigure()

        ElseIf radius > 0 Then
            ' Example: a 100x40 rect at the origin with radius 10 gives diameter 20, so the top
            ' line runs from x=10 to 90 and the top-right arc's box starts at x=80. Angles run
            ' clockwise from the positive x axis, so the segments trace the outline clockwise from
            ' the top edge, each starting where the previous one ended.
            Dim diameter As Integer = radius * 2

            ' Top line.
            path.AddLine(rect.Left + radius, rect.Top,
                         rect.Right - radius, rect.Top)

            ' Top right corner.
            path.AddArc(rect.Right - diameter, rect.Top, diameter, diameter,
                        270.0F, 90.0F)

            ' Right line.
            path.AddLine(rect.Right, rect.Top + radius,
                         rect.Right, rect.Bottom - radius)

            ' Bottom right corner.
            path.AddArc(rect.Right - diameter, rect.Bottom - diameter,
                        diameter, diameter, 0.0F, 90.0F)

            ' Bottom line.
            path.AddLine(rect.Right - radius, rect.Bottom,
                         rect.Left + radius, rect.Bottom)

            ' Bottom left corner.
            path.AddArc(rect.Left, rect.Bottom - diameter, diameter, diameter,
                        90.0F, 90.0F)

            ' Left line.
            path.AddLine(rect.Left, rect.Bottom - radius,
                         rect.Left, rect.Top + radius)

            ' Top left corner.
            path.AddArc(rect.Left, rect.Top, diameter, diameter,
                        180.0F, 90.0F)

            ' Joins the end of the top-left arc back to the start of the top line.
            path.CloseFigure()

        Else
            Throw New ArgumentOutOfRangeException(
               "radius",
               radius,
               "Radius has to be a positive integer")
        End If

        Return path
    End Function

    ''' <summary>
    ''' Create a rounded graphics path.
    ''' </summary>
    ''' 
    ''' <param name="size">The size of the path.</param>
    ''' <param name="radius">The radius of the rounded corners.</param>
    ''' 
    ''' <returns>A rounded graphics path.</returns>
    ''' 
    Function CreateRoundedGraphicsPath(ByVal size As Size, ByVal radius As Integer) As GraphicsPath
        ' Anchored at the origin, so the path lines up with a control's own client coordinates.
        Return CreateRoundedGraphicsPath(
            New Rectangle(New Point(0, 0), size), radius)
    End Function

    ''' <summary>
    ''' Create a rounded region.
    ''' </summary>
    ''' 
    ''' <param name="rect">A rectangle.</param>
    ''' <param name="radius">The radius of the rounded corners.</param>
    ''' 
    ''' <returns>A rounded region.</returns>
    ''' 
    Function CreateRoundedRegion(ByVal rect As Rectangle, ByVal radius As Integer) As Region
        ' Same radius rules as the path: zero gives square corners and a negative radius throws.
        Using path As GraphicsPath = CreateRoundedGraphicsPath(rect, radius)
            Return New Region(path)
        End Using
    End Function

    ''' <summary>
    ''' Create a rounded region.
    ''' </summary>
    ''' 
    ''' <param name="size">The size of the region.</param>
    ''' <param name="radius">The radius of the rounded corners.</param>
    ''' 
    ''' <returns>A rounded region.</returns>
    ''' 
    Function CreateRoundedRegion(ByVal size As Size, ByVal radius As Integer) As Region
        Return CreateRoundedRegion(
            New Rectangle(New Point(0, 0), size), radius)
    End Function


End Module

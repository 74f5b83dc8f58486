''' <summary>
''' Mono's Windows Forms has no Control.LogicalToDeviceUnits (.NET 4.7): the same scaling of a
''' length at 96 dpi to the dpi the form is shown at.
''' </summary>
Partial Class frmShutdown

    Private Shadows Function LogicalToDeviceUnits(ByVal iValue As Integer) As Integer
        Return CInt(iValue * CurrentAutoScaleDimensions.Height / 96)
    End Function

End Class

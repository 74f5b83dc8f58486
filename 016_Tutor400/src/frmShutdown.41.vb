Partial Class frmShutdown

    ''' <summary>
    ''' Scales a length given at 96 dpi to the screen's resolution. Mono's forms lack the
    ''' framework's own LogicalToDeviceUnits, which the layout calls.
    ''' </summary>
    Private Shadows Function LogicalToDeviceUnits(ByVal iValue As Integer) As Integer
        Using g As Graphics = CreateGraphics()
            Return CInt(iValue * g.DpiX / 96)
        End Using
    End Function

End Class

''' <summary>
''' Pairs a display string with a separate value, and ToString returns Text so list controls show
''' Text instead of Value.
''' </summary>
Public Class ComboboxItem
    Public Text As String
    Public Value As String
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

' Stand-in for the video streamer client library (Streamer.HttpTexts): the property names and
' values of the streamer's HTTP protocol, as the tutor writes them into its settings and streams.
Namespace Streamer

    Public NotInheritable Class HttpTexts

        Public NotInheritable Class Properties
            Public Const Quality As String = "quality"
            Public Const Size As String = "size"
            Public Const Norm As String = "norm"
            Public Const Deinterlace As String = "deinterlace"
            Public Const Input As String = "input"
            Public Const Username As String = "username"
            Public Const Password As String = "password"
            Public Const File As String = "file"
        End Class

        Public NotInheritable Class Values
            Public NotInheritable Class Source
                Public Const Live As String = "live"
            End Class
        End Class

    End Class

End Namespace

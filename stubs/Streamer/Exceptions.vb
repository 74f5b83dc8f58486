' Stand-in for the video streamer client library (Streamer.Exceptions): the errors a streamer
' request can end in, as the tutor catches them.
Namespace Streamer.Exceptions

    Public Class CannotGetThisPropertyException
        Inherits Exception
    End Class

    Public Class CannotSetThisPropertyException
        Inherits Exception
    End Class

    Public Class CommandUnknownException
        Inherits Exception
    End Class

    Public Class FileDoesNotExistException
        Inherits Exception
    End Class

    Public Class FileExistsException
        Inherits Exception
    End Class

    Public Class InetException
        Inherits Exception
    End Class

    Public Class LoginException
        Inherits Exception
    End Class

    Public Class NoSuchPropertyException
        Inherits Exception
    End Class

    Public Class NoSuchStreamException
        Inherits Exception
    End Class

    Public Class NullPointerException
        Inherits Exception
    End Class

    Public Class RunInitFirstException
        Inherits Exception
    End Class

    Public Class SourceReservedException
        Inherits Exception
    End Class

    Public Class StreamNotCompleteException
        Inherits Exception
    End Class

    Public Class UnknownException
        Inherits Exception
    End Class

    Public Class UsernameOrPasswordNotSetException
        Inherits Exception
    End Class

End Namespace

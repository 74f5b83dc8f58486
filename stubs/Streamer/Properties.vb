' Stand-in for the video streamer client library (Streamer.Properties): the keys of a streamer
' server's, stream's and file's property tables and of the tutor's stream setup. Names that the
' callers use for one meaning share one value.
Namespace Streamer

    Public Enum Properties
        ' Server
        ServerAddress
        ADDRESS = ServerAddress
        IP = ServerAddress
        Computer_IP = ServerAddress
        ServerName
        SERVER_NAME = ServerName
        IsAlive
        SERVER_ISALIVE = IsAlive
        ServerResponding = IsAlive
        ServerIsRunning = IsAlive
        IsConnected
        SERVER_ISCONNECTED = IsConnected
        UserName
        Password
        URI
        AppPath
        VideoCardID
        LocalStreamer
        SMIP_UDPPORT
        ' Stream and file
        StreamType
        STREAM_SOURCE = StreamType
        StreamName
        STREAM_NAME = StreamName
        StreamGuid
        Filename
        STREAM_FILENAME = Filename
        ' Stream setup
        Quality
        STREAM_VIDEO_QUALITY = Quality
        Size
        STREAM_VIDEO_SIZE = Size
        Norm
        STREAM_NORM = Norm
        Deinterlace
        STREAM_VIDEO_DEINTERLACE = Deinterlace
        Input
        STREAM_VIDEO_INPUT = Input
    End Enum

End Namespace

' Stand-in for the video streamer client library (Streamer.Properties): the keys of a streamer
' server's, stream's and file's property tables and of the tutor's stream setup. Names that the
' callers use for one meaning share one value. The stream setup keys have the numbers the
' preferences form indexes the setup with (6 quality, 14 size, 16 deinterlace, 22 norm, 27 input).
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
        URI = 40
        AppPath
        VideoCardID
        LocalStreamer
        SMIP_UDPPORT
        ' Stream and file
        StreamType = 30
        STREAM_SOURCE = StreamType
        StreamName
        STREAM_NAME = StreamName
        StreamGuid
        Filename
        STREAM_FILENAME = Filename
        ' Stream setup
        Quality = 6
        STREAM_VIDEO_QUALITY = Quality
        Size = 14
        STREAM_VIDEO_SIZE = Size
        Norm = 22
        STREAM_NORM = Norm
        Deinterlace = 16
        STREAM_VIDEO_DEINTERLACE = Deinterlace
        Input = 27
        STREAM_VIDEO_INPUT = Input
    End Enum

End Namespace

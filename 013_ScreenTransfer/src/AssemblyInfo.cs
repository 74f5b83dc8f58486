using System.Runtime.CompilerServices;

// The sender stand-in and the tests use the capture, codec and packet classes.
[assembly: InternalsVisibleTo("ScreenSender")]
[assembly: InternalsVisibleTo("ScreenTransfer.Tests")]

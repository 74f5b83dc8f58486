// The event that MessageLogger raises: its listeners get the bare message.
public sealed partial class MessageLogger
{
    public delegate void LogHandler(string message);

    public event LogHandler MessageLogged;
}

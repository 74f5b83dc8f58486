#define TRACE

using System.Diagnostics;

public sealed partial class MessageLogger
{
    private void WriteMessage(string message, bool notify)
    {
        Trace.WriteLine(MessageTable.dw(1339625689) + message);
        if (notify)
        {
            MessageLogger.LogHandler handler = MessageLogged;
            if (handler != null)
            {
                handler.Invoke(message);
            }
        }
    }
}

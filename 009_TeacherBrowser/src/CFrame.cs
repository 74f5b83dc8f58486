/*
 * Stores the name, URL, header, post data, the pDisp object and a completion flag for one frame.
 * The constructor fills all six values, and the Get methods return them without locking. Each Set
 * method changes one value while holding the object's own monitor. Disposal goes from Dispose()
 * through Dispose(true) to Destruct.
 */
using System;
using System.Threading;

public class CFrame : IDisposable
{
    #region Constructor
    /// <summary>
    /// The IsCompleted argument sets the starting value of the completion flag, which later calls
    /// can only raise to true.
    /// </summary>
    public CFrame(string aName, string aUrl, string aHeader, string aPostData, Object inpDisp, bool IsCompleted)
    {
        name = aName;
        url = aUrl;
        header = aHeader;
        postData = aPostData;
        pDisp = inpDisp;
        frameCompleted = IsCompleted;
    }
    #endregion

    #region Destructor (Dispose)
    void Destruct(bool disposing)
    {
    }
    #endregion

    #region Data access methods
    public string GetFrameName()
    {
        return name;
    }

    public string GetFrameUrl()
    {
        return url;
    }

    public string GetFrameHeader()
    {
        return header;
    }

    public string GetFramePostData()
    {
        return postData;
    }

    public Object GetFramepDisp()
    {
        return pDisp;
    }

    public bool GetCompletedStatus()
    {
        return frameCompleted;
    }

    public void SetFrameName(string aName)
    {
        // The setters lock on this instance, so a setter waits while any other code holds a lock
        // on the same object.
        Monitor.Enter(this);
        name = aName;
        Monitor.Exit(this);
    }

    public void SetFrameUrl(string aUrl)
    {
        Monitor.Enter(this);
        url = aUrl;
        Monitor.Exit(this);
    }

    public void SetFrameHeader(string aHeader)
    {
        Monitor.Enter(this);
        header = aHeader;
        Monitor.Exit(this);
    }

    public void SetFramePostData(string aPostData)
    {
        Monitor.Enter(this);
        postData = aPostData;
        Monitor.Exit(this);
    }

    public void SetFrameDisp(Object indisp)
    {
        Monitor.Enter(this);
        pDisp = indisp;
        Monitor.Exit(this);
    }

    /// <summary>
    /// No other method clears the flag, so a frame marked completed stays completed.
    /// </summary>
    public void SetFrameCompleted()
    {
        Monitor.Enter(this);
        frameCompleted = true;
        Monitor.Exit(this);
    }
    #endregion

    #region Disposable
    protected virtual void Dispose(bool disposing)
    {
        // Destruct runs only when Dispose is called directly, not on the false path.
        if (disposing)
            Destruct(disposing);
    }

    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
        // KeepAlive keeps the object reachable until GC.SuppressFinalize has run.
        GC.KeepAlive(this);
    }
    #endregion

    #region Local variables
    private string name;
    private string url;
    private string header;
    private string postData;
    private Object pDisp;
    private bool frameCompleted;
    #endregion
}

/*
 * Holds a display name together with a COM moniker, and releases that moniker when the object is
 * disposed.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace AsfStream
{
  public class AVCodec : IDisposable
  {
    public string Name;
    public IMoniker Moniker;

    public AVCodec(string name, IMoniker moniker)
    {
      this.Name = name;
      this.Moniker = moniker;
    }

    public void Dispose()
    {
      if (this.Moniker != null)
        DShowNET.DsCom.ReleaseComObject(this.Moniker);
      // Clearing the field makes any later Dispose call skip the release.
      this.Moniker = null;
    }
  }
}

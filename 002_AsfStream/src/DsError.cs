/*
 * Turns a failing DirectShow HRESULT into an exception whose message carries the text that
 * AMGetErrorText returns for that code.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace AsfStream
{
  public class DsError
  {
    public static int AMGetErrorText(int hr, StringBuilder buf, int max)
    {
      return DShowNET.DsCom.AMGetErrorText(hr, buf, max);
    }

    public static void ThrowExceptionForHR(int hr)
    {
      // These two codes are reported as the device being in use, with the DirectShow text kept in
      // the inner exception.
      if (hr == -2147220969 || hr == -2147024809)
      {
        StringBuilder buf = new StringBuilder(1000, 1000);
        DsError.AMGetErrorText(hr, buf, 1000);
        throw new DeviceInUseException("Selected capture device is used by another program.", new Exception("DirectShow Error: " + buf.ToString()));
      }
      else
      {
        // Any other negative result throws, while zero and positive results return quietly.
        if (hr < 0)
        {
          StringBuilder buf = new StringBuilder(1000, 1000);
          DsError.AMGetErrorText(hr, buf, 1000);
          throw new NotSupportedException("DirectShow Error: " + buf.ToString());
        }
      }
    }
  }
}

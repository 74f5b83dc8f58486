/*
 * Runs the Windows Forms application as a single instance by testing a named mutex. The process
 * that acquires it shows the main form. A later process instead finds another running process with
 * its own name and then ends without showing any window.
 */
using System;
using System.Diagnostics;
using System.Threading;

internal partial class Module1
 {
    [STAThreadAttribute()]
    private static int Main()
    {
        return WinMain(IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, 0);
    }
    
    [STAThreadAttribute()]
    internal static int WinMain(IntPtr hInstance, IntPtr hPrevInstance, IntPtr lpCmdLine, int nCmdShow)
    {
        Mutex cbMutex = null;
        Process proc_cur = null;
        Process[] arr_procs = null;
        Process other_proc = null;
        Process proc = null;
        int returnFun = 0;
        // The mutex is not owned when created. The immediate WaitOne below claims it, and returns
        // false while another process holds the same name.
        cbMutex = new System.Threading.Mutex(false, "PridelioTeacherBrowserMutex");
        if (!cbMutex.WaitOne(0, false))
        {
            // Process is already present
            proc_cur = null;
            arr_procs = null;
            other_proc = null;
            proc = null;
            proc_cur = Process.GetCurrentProcess();
            // The result includes the current process, so another instance exists only when more
            // than one entry comes back.
            arr_procs = Process.GetProcessesByName(proc_cur.ProcessName);
            // Get other instance of this application.
            if (arr_procs.Length > 1)
            {
                int i = 0;
                while (i < arr_procs.Length)
                {
                    proc = Process.GetProcessById(arr_procs[i].Id);
                    // Comparing ids skips the current process, and the first other match is kept.
                    if (proc.Id != proc_cur.Id)
                    {
                        other_proc = proc;
                        break;
                    }
                    i = i + 1;
                }
            }
            // Exit program
            returnFun = 0;
        }
        else
        {
            // Normal flow, starting application
            // Blocks until the main form closes.
            System.Windows.Forms.Application.Run(new TeacherBrowser.Form1());
            if (cbMutex.WaitOne(0, false))
            {
                returnFun = 0;
            }
            else
            {
                returnFun = 0;
            }
        }
        return returnFun;
    }
 }

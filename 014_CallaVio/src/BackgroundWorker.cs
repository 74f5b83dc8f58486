/*
 * Runs a DoWork delegate on a new background thread with the object given to Run, then passes its
 * result to WorkCompleted on the UI thread of the control that owns the handler. Run stores the
 * argument in a shared field and starts the thread, ThreadCode reads it back, and Stop aborts the
 * thread while it is alive.
 */
using System;
using System.Threading;

namespace CallaVio
{
    public class BackgroundWorker : System.ComponentModel.Component
    {
        private System.ComponentModel.Container components = null;
        private Thread thrd = null;
        private Object arg = null;
        public event WorkCompletedEventHandler WorkCompleted;
        public event DoWorkEventHandler DoWork;
        public BackgroundWorker(System.ComponentModel.IContainer container)
        {
            container.Add(this);
            InitializeComponent();
        }
        public BackgroundWorker()
        {
            InitializeComponent();
        }

        public void Run(object parameters)
        {
            // Each Run creates a fresh thread and overwrites thrd, so Stop only reaches the thread
            // from the latest call.
            thrd = new Thread(new ThreadStart(ThreadCode));
            thrd.IsBackground = true;
            // Set before Start so the new thread reads this call's value; a later Run overwrites
            // it.
            arg = parameters;
            thrd.Start();
        }

        public void Stop()
        {
            if (thrd != null)
            {
                if (thrd.IsAlive) 
                {
                    thrd.Abort();
                }
            }
        }


        private void ThreadCode()
        {
            if (DoWork != null)
            {
                object data = DoWork(arg);
                // The result travels as the handler's single argument; the delegate's Target must
                // be a Control, and Invoke blocks the worker until the handler finishes.
                object[] args = new object[1] { data };
                if (WorkCompleted != null)
                {
                    ((System.Windows.Forms.Control)WorkCompleted.Target).Invoke(WorkCompleted, args);
                }
            }
        }


        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }
    }
}

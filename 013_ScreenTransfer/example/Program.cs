// Example host of ScreenTransfer's ScreenView, as Tutor400's screen view window hosts it: a Client
// receives a student's screen into the view.
//
//   ScreenViewExample.exe [SENDER_IP [OWN_IP]] [--record | --play]
//
// Both addresses default to 127.0.0.1. --record and --play set the ClientRecord or ClientPlayRecord
// registry value that Client reads at start (the other one is cleared); without either both are
// cleared.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using CMCCommon;
using Microsoft.Win32;
using ScreenTransfer;

namespace ScreenViewExample
{
    internal class ExampleForm : Form
    {
        private readonly ScreenView mView = new ScreenView();
        private readonly CheckBox mRemoteControl = new CheckBox();
        private readonly string mSenderIp;
        private readonly string mOwnIp;
        private Client mClient;

        [STAThread]
        private static void Main(string[] args)
        {
            List<string> addresses = new List<string>();
            string record = "";
            foreach (string arg in args)
            {
                if (arg.StartsWith("--"))
                    record = arg;
                else
                    addresses.Add(arg);
            }
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(CMCCommonDefs.GetSharedComponentsRegistryRoot() + @"\ScreenTransfer"))
            {
                key.SetValue("ClientRecord", record == "--record" ? 1 : 0, RegistryValueKind.DWord);
                key.SetValue("ClientPlayRecord", record == "--play" ? 1 : 0, RegistryValueKind.DWord);
            }
            addresses.Add("127.0.0.1");
            addresses.Add("127.0.0.1");
            Application.Run(new ExampleForm(addresses[0], addresses[1]));
        }

        private ExampleForm(string aSenderIp, string aOwnIp)
        {
            mSenderIp = aSenderIp;
            mOwnIp = aOwnIp;
            Text = "Screen from student " + aSenderIp;
            ClientSize = new Size(800, 600);

            FlowLayoutPanel bar = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 32 };
            Button start = new Button { Text = "Start" };
            Button stop = new Button { Text = "Stop" };
            mRemoteControl.Text = "Remote control";
            mRemoteControl.AutoSize = true;
            bar.Controls.AddRange(new Control[] { start, stop, mRemoteControl });
            mView.Dock = DockStyle.Fill;
            Controls.Add(mView);
            Controls.Add(bar);

            start.Click += (s, e) => StartReceiving();
            stop.Click += (s, e) => StopReceiving();
            mRemoteControl.CheckedChanged += (s, e) =>
            {
                if (mClient != null)
                {
                    mClient.RemoteControl = mRemoteControl.Checked;
                }
                // The view takes the keys once it has the focus.
                mView.Focus();
            };
            Shown += (s, e) => StartReceiving();
            FormClosing += (s, e) => StopReceiving();
        }

        private void StartReceiving()
        {
            if (mClient != null)
            {
                return;
            }
            mClient = new Client();
            mClient.Start(mOwnIp, mSenderIp, false, new Dictionary<short, string>(), mView);
            mClient.RemoteControl = mRemoteControl.Checked;
        }

        private void StopReceiving()
        {
            if (mClient != null)
            {
                mClient.Stop();
                mClient = null;
            }
        }
    }
}

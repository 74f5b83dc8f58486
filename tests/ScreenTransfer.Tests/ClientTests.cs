using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CMCCommon;
using Input;
using Microsoft.Win32;
using ScreenTransfer.Packets;
using Xunit;

namespace ScreenTransfer.Tests
{
    /// <summary>A ScreenView whose input events the tests raise, and whose fallback picture they read.</summary>
    public class TestView : ScreenView
    {
        public Bitmap Picture
        {
            get { return (Bitmap)Controls.OfType<PictureBox>().Single().Image; }
        }

        /// <summary>Raises the mouse event aEvent (Move, Down, Up, Click) of the fallback picture, as a pointer over it does.</summary>
        public void PictureMouse(string aEvent, MouseButtons aButton, Point aPoint)
        {
            typeof(Control).GetMethod("OnMouse" + aEvent, BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(Controls.OfType<PictureBox>().Single(), new object[] { new MouseEventArgs(aButton, 1, aPoint.X, aPoint.Y, 0) });
        }

        public void Key(Keys aKey)
        {
            OnKeyDown(new KeyEventArgs(aKey));
        }

        public void LeftDown(Point aPoint)
        {
            OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, aPoint.X, aPoint.Y, 0));
        }

        public void Unfocus()
        {
            OnLostFocus(EventArgs.Empty);
        }
    }

    /// <summary>One view for all client tests: making one waits seconds for Direct3D to fail.</summary>
    public sealed class ViewFixture : IDisposable
    {
        public readonly TestView View = new TestView { Size = new Size(400, 280) };

        public void Dispose()
        {
            View.Dispose();
        }
    }

    [Collection("Screen")]
    public class ClientTests : IClassFixture<ViewFixture>, IDisposable
    {
        private readonly TestView mView;
        private readonly TestSender mSender = new TestSender(true);
        private readonly Client mClient = new Client();
        private int mSequence = int.MinValue;

        public ClientTests(ViewFixture aFixture)
        {
            mView = aFixture.View;
            // Client reads these at start: a playback left set by the example would open a file dialog.
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(CMCCommonDefs.GetSharedComponentsRegistryRoot() + @"\ScreenTransfer"))
            {
                key.SetValue("ClientRecord", 0);
                key.SetValue("ClientPlayRecord", 0);
            }
            mClient.Start("127.0.0.1", "127.0.0.1", false, new Dictionary<short, string>(), mView);
            mSender.WaitNotice(ConnectNoticeType.HelloUnicast);
        }

        public void Dispose()
        {
            mClient.Stop();
            mSender.Dispose();
        }

        private bool Shows(Color aLeft, Color aRight)
        {
            return TestSender.Within(() =>
            {
                mSender.SendFrame(mSequence++, true);
                Bitmap picture = mView.Picture;
                return picture != null && picture.Size == TestSender.Area.Size
                    && TestSender.Near(picture.GetPixel(20, 35), aLeft) && TestSender.Near(picture.GetPixel(80, 35), aRight);
            });
        }

        /// <summary>Shows the sender's picture, then turns remote control on and waits for the view to take inputs.</summary>
        private void StartRemoteControl()
        {
            mSender.Paint(Color.Red, Color.Blue);
            Assert.True(Shows(Color.Red, Color.Blue));
            mClient.RemoteControl = true;
            Assert.True(TestSender.Within(() => mView.CaptureInputs));
        }

        /// <summary>Reads the next control block and adds the inputs and general commands it holds.</summary>
        private void ReceiveInputs(List<INPUT> aInputs, List<GeneralCommand> aCommands)
        {
            byte[] data = mSender.ReceiveControl();
            for (int pos = 0; pos < data.Length;)
            {
                if (data[pos] == PacketType.Inputs)
                {
                    INPUT[] read;
                    pos += Inputs.Decode(data, pos, data.Length - pos, out read);
                    aInputs.AddRange(read);
                }
                else if (data[pos] == PacketType.GeneralCmd)
                {
                    GeneralCommand command;
                    pos += GeneralCmd.Decode(data, pos, data.Length - pos, out command);
                    aCommands.Add(command);
                }
                else
                {
                    break;
                }
            }
        }

        [Fact]
        public void PictureAppearsAndUpdates()
        {
            mSender.Paint(Color.Red, Color.Blue);
            Assert.True(Shows(Color.Red, Color.Blue));
            Assert.Equal(TestSender.Area.Size, mView.ImageSize);

            // Only the changed left blocks are sent; the fallback view draws once a second.
            mSender.Paint(Color.Lime, Color.Blue);
            TestSender.Pump(1100);
            mSender.SendFrame(mSequence++, false);
            Assert.True(TestSender.Within(() => TestSender.Near(mView.Picture.GetPixel(20, 35), Color.Lime)));
            TestSender.AssertNear(Color.Blue, mView.Picture.GetPixel(80, 35));
        }

        [Fact]
        public void StopSendsByeAndClearsTheView()
        {
            mSender.Paint(Color.Red, Color.Blue);
            Assert.True(Shows(Color.Red, Color.Blue));

            mClient.Stop();

            mSender.WaitNotice(ConnectNoticeType.Bye);
            Assert.Null(mView.Picture);
        }

        [Fact]
        public void StartsAgainAfterStop()
        {
            mClient.Stop();
            mClient.Start("127.0.0.1", "127.0.0.1", false, new Dictionary<short, string>(), mView);
            mSender.Paint(Color.Red, Color.Blue);
            Assert.True(Shows(Color.Red, Color.Blue));
        }

        [Fact]
        public void GapInTheReliableStreamAsksForAFullUpdate()
        {
            mSender.Paint(Color.Red, Color.Blue);
            Assert.True(Shows(Color.Red, Color.Blue));
            // The new stream itself asked for one.
            mSender.WaitNotice(ConnectNoticeType.FullUpdate);

            mSender.SendFrame(0, true);
            mSender.Paint(Color.Lime, Color.Blue);
            mSender.SendFrame(2, false);

            mSender.WaitNotice(ConnectNoticeType.FullUpdate);
        }

        [Fact]
        public void RemoteControlSendsTheViewsInputs()
        {
            StartRemoteControl();
            mView.Key(Keys.A);
            mView.Unfocus();
            mView.LeftDown(new Point(200, 140));

            List<INPUT> inputs = new List<INPUT>();
            List<GeneralCommand> commands = new List<GeneralCommand>();
            while (inputs.Count < 2 || commands.Count < 1)
            {
                ReceiveInputs(inputs, commands);
            }

            Assert.Equal(Constants.INPUT_KEYBOARD, inputs[0].type);
            Assert.Equal((ushort)Keys.A, inputs[0].ki.wVk);
            Assert.Equal(GeneralCommand.LostFocus, Assert.Single(commands));
            Assert.Equal(Constants.INPUT_MOUSE, inputs[1].type);
            Assert.Equal(Constants.MOUSEEVENTF_LEFTDOWN | Constants.MOUSEEVENTF_ABSOLUTE, inputs[1].mi.dwFlags);
            Assert.InRange(inputs[1].mi.dx / (double)int.MaxValue, 0.48, 0.52);
            Assert.InRange(inputs[1].mi.dy / (double)int.MaxValue, 0.48, 0.52);
        }

        [Fact]
        public void RemoteControlSendsMovesAndClicksOnTheFallbackPicture()
        {
            StartRemoteControl();
            mView.PictureMouse("Move", MouseButtons.None, new Point(100, 70));
            mView.PictureMouse("Down", MouseButtons.Left, new Point(300, 210));
            mView.PictureMouse("Up", MouseButtons.Left, new Point(300, 210));
            mView.PictureMouse("Click", MouseButtons.Left, new Point(300, 210));

            List<INPUT> inputs = new List<INPUT>();
            Assert.True(TestSender.Within(() =>
            {
                ReceiveInputs(inputs, new List<GeneralCommand>());
                return inputs.Count >= 3;
            }));

            Assert.Equal(new[] { Constants.MOUSEEVENTF_MOVE, Constants.MOUSEEVENTF_LEFTDOWN, Constants.MOUSEEVENTF_LEFTUP },
                inputs.Select(i => i.mi.dwFlags & ~Constants.MOUSEEVENTF_ABSOLUTE));
            Assert.InRange(inputs[0].mi.dx / (double)int.MaxValue, 0.23, 0.27);
            Assert.InRange(inputs[0].mi.dy / (double)int.MaxValue, 0.23, 0.27);
            Assert.InRange(inputs[2].mi.dx / (double)int.MaxValue, 0.73, 0.77);
            Assert.InRange(inputs[2].mi.dy / (double)int.MaxValue, 0.73, 0.77);
        }
    }
}

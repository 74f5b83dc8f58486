using System;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Xunit;

namespace AsfStream.Tests
{
    // The jobs of the Stream Config dialog that AsfStreamTester2's Main opens.
    public class StreamSettingsFormTests : CaptureTestBase
    {
        private const int WebHigh = 7;

        [Fact]
        public void ListsDevicesConnectorsProfilesAndTVFormats()
        {
            StreamSettingsForm form = OpenDialog();

            Assert.Equal(new[] { "Stand-in TV Capture", "Stand-in Camera" }, Find<ComboBox>(form, "cmb_videodev").Items.Cast());
            Assert.Equal(new[] { "Stand-in Sound Card", "Stand-in USB Microphone" }, Find<ComboBox>(form, "cmb_audiodev").Items.Cast());
            Assert.Equal(new[] { "Video Tuner", "Video Composite", "Video SVideo" }, Rows(form, "lbx_InputConnectors"));
            Assert.Equal(new[] { 0 }, Checked(form, "lbx_InputConnectors"));
            Assert.Equal(new[] { "Microphone", "Line In", "CD Audio" }, Rows(form, "lbx_inputconnectors2"));
            Assert.Equal(new[] { 0 }, Checked(form, "lbx_inputconnectors2"));
            Assert.Equal(12, Rows(form, "lbx_quality").Length);
            Assert.Equal("Video for broadband NTSC (384 Kbps) (320x240)", Rows(form, "lbx_quality")[WebHigh]);
            Assert.Equal(new[] { WebHigh }, Checked(form, "lbx_quality"));
            Assert.Equal(new[] { "NTSC M", "PAL B", "PAL D", "PAL I", "SECAM L" }, Rows(form, "lbx_tvformat"));
            Assert.Equal(new[] { 1 }, Checked(form, "lbx_tvformat"));
            // Without a settings file the streamer takes LoadSettings' defaults: country 1, channel 1.
            Assert.Equal("1", Find<TextBox>(form, "txt_channel").Text);
            Assert.Equal("Cable", Find<ComboBox>(form, "cmb_inputtype").Text);
        }

        [Fact]
        public void ChangingADeviceRebuildsTheStreamer()
        {
            StreamSettingsForm form = OpenDialog();
            Streamer first = StreamerOf(form);
            Choose(form, "lbx_quality", 1);

            Find<ComboBox>(form, "cmb_videodev").SelectedIndex = 1;
            Application.DoEvents();

            Streamer second = StreamerOf(form);
            Assert.NotSame(first, second);
            Assert.Equal(1, second.CurrentVideoDevice);
            Assert.Equal("Mobile Medium", second.CurrentVideoProfile.Name);
            // The camera has no crossbar, tuner or decoder; the lists are rebuilt, not added to.
            Assert.Empty(Rows(form, "lbx_InputConnectors"));
            Assert.Empty(Rows(form, "lbx_tvformat"));
            Assert.False(Find<TextBox>(form, "txt_channel").Enabled);
            Assert.Equal(new[] { 1 }, Checked(form, "lbx_quality"));
            Assert.Equal(12, Rows(form, "lbx_quality").Length);

            Find<ComboBox>(form, "cmb_audiodev").SelectedIndex = 1;
            Application.DoEvents();

            Streamer third = StreamerOf(form);
            Assert.NotSame(second, third);
            Assert.Equal(1, third.CurrentAudioDevice);
            Assert.Equal(1, third.CurrentVideoDevice);
            Assert.Equal(new[] { "Microphone" }, Rows(form, "lbx_inputconnectors2"));
            Assert.Equal(new[] { 0 }, Checked(form, "lbx_inputconnectors2"));
        }

        [Fact]
        public void TestStreamStartsStreamingAndShowsTheStreamUrl()
        {
            StreamSettingsForm form = OpenDialog();
            Streamer streamer = StreamerOf(form);

            Click(form, "btn_start");

            LinkLabel url = Find<LinkLabel>(form, "lbl_streamurl");
            Assert.True(streamer.IsStreaming);
            Assert.True(url.Visible);
            Assert.Equal(streamer.GetMmsURLIP(), url.Text);
            Assert.StartsWith("mms://", url.Text);
            Assert.EndsWith(":8080", url.Text);
            Assert.Equal("Stop Stream", Find<Button>(form, "btn_start").Text);
            Assert.False(Find<CheckedListBox>(form, "lbx_quality").Enabled);

            Click(form, "btn_start");

            Assert.False(streamer.IsStreaming);
            Assert.False(url.Visible);
            Assert.Equal("Test Stream", Find<Button>(form, "btn_start").Text);
        }

        [Fact]
        public void ClosingTheDialogDuringATestStreamStopsIt()
        {
            StreamSettingsForm form = OpenDialog();
            Streamer streamer = StreamerOf(form);
            Click(form, "btn_start");

            // As the title bar's close button does.
            form.Close();
            Application.DoEvents();

            Assert.False(streamer.IsStreaming);
        }

        [Fact]
        public void SaveSettingsWritesTheFileThatANewDialogReadsBack()
        {
            StreamSettingsForm form = OpenDialog();
            Choose(form, "lbx_InputConnectors", 1);
            Choose(form, "lbx_inputconnectors2", 2);
            Choose(form, "lbx_quality", 1);
            Choose(form, "lbx_tvformat", 4);
            Find<TextBox>(form, "txt_channel").Text = "7";

            Click(form, "btn_save");

            XmlDocument saved = new XmlDocument();
            saved.Load(Path.Combine(m_Dir, "streamsetting.xml"));
            Assert.Equal("Video Composite", saved.DocumentElement["CurrentVideoInputConnector"].InnerText);
            Assert.Equal("CD Audio", saved.DocumentElement["CurrentAudioInputConnector"].InnerText);
            Assert.Equal("Mobile Medium", saved.DocumentElement["CurrentVideoProfile"].InnerText);
            Assert.Equal("7", saved.DocumentElement["Channel"].InnerText);

            StreamSettingsForm again = OpenDialog();

            Assert.Equal(new[] { 1 }, Checked(again, "lbx_InputConnectors"));
            Assert.Equal(new[] { 2 }, Checked(again, "lbx_inputconnectors2"));
            Assert.Equal(new[] { 1 }, Checked(again, "lbx_quality"));
            Assert.Equal(new[] { 4 }, Checked(again, "lbx_tvformat"));
            Assert.Equal("7", Find<TextBox>(again, "txt_channel").Text);
        }

        [Fact]
        public void SaveSettingsAfterADeviceChangeWritesTheNewDevice()
        {
            StreamSettingsForm form = OpenDialog();
            Find<ComboBox>(form, "cmb_videodev").SelectedIndex = 1;
            Application.DoEvents();

            Click(form, "btn_save");

            XmlDocument saved = new XmlDocument();
            saved.Load(Path.Combine(m_Dir, "streamsetting.xml"));
            Assert.Equal("1", saved.DocumentElement["VideoDevice"].InnerText);
        }

        [Fact]
        public void SavedAntennaComesBackInANewDialog()
        {
            StreamSettingsForm form = OpenDialog();
            Find<ComboBox>(form, "cmb_inputtype").SelectedIndex = 1;
            Application.DoEvents();

            Click(form, "btn_save");
            StreamSettingsForm again = OpenDialog();

            Assert.Equal("Antenna", Find<ComboBox>(again, "cmb_inputtype").Text);
        }

        [Fact]
        public void RestoreDefaultsRebuildsTheStreamerWithTheDeviceDefaults()
        {
            StreamSettingsForm form = OpenDialog();
            Streamer first = StreamerOf(form);
            Choose(form, "lbx_InputConnectors", 2);
            Choose(form, "lbx_quality", 0);

            Click(form, "btn_default");

            Assert.NotSame(first, StreamerOf(form));
            Assert.Equal(new[] { 0 }, Checked(form, "lbx_InputConnectors"));
            Assert.Equal(new[] { WebHigh }, Checked(form, "lbx_quality"));
            Assert.Equal(3, Rows(form, "lbx_InputConnectors").Length);
            Assert.Equal(12, Rows(form, "lbx_quality").Length);
        }

        [Fact]
        public void WithoutDevicesTheDialogSaysSoAndLocksItsControls()
        {
            Environment.SetEnvironmentVariable(NoDevicesVariable, "none");
            string shown = null;
            // The message box is modal: a timer on its message loop closes it.
            Timer closer = Keep(new Timer { Interval = 100 });
            closer.Tick += delegate
            {
                foreach (Form open in Application.OpenForms)
                {
                    if (!(open is StreamSettingsForm))
                    {
                        shown = open.Text;
                        open.Close();
                        closer.Stop();
                        return;
                    }
                }
            };
            closer.Start();

            StreamSettingsForm form = OpenDialog();

            Assert.Equal("Error", shown);
            Assert.Null(StreamerOf(form));
            Assert.False(Find<ComboBox>(form, "cmb_videodev").Enabled);
            Assert.False(Find<Button>(form, "btn_start").Enabled);
            Assert.False(Find<Button>(form, "btn_save").Enabled);
            Assert.True(Find<Button>(form, "btn_close").Enabled);
        }
    }

    internal static class ItemsExtensions
    {
        public static string[] Cast(this ComboBox.ObjectCollection items)
        {
            string[] names = new string[items.Count];
            items.CopyTo(names, 0);
            return names;
        }
    }
}

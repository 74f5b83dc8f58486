using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace AsfStream.Tests
{
    // Encoder and AviEncoder, the library calls of README's example, and the rules the dialog rests on.
    public class CaptureTests : CaptureTestBase
    {
        [Fact]
        public void EncoderRecordsToTheChosenFileWithItsPreviewWindow()
        {
            Form owner = Keep(new Form());
            Encoder encoder = Keep(new Encoder(0, 0));
            encoder.setOwner(owner);
            encoder.WindowLeft = 30;
            string file = Path.Combine(m_Dir, "capture.wmv");

            Assert.True(encoder.Start(file, true));
            Assert.True(encoder.IsEncoding);
            encoder.Stop();

            Assert.False(encoder.IsEncoding);
            Assert.True(File.Exists(file));
            Assert.Equal(30, encoder.GetSettings().window_x);
        }

        [Fact]
        public void AviEncoderListsItsCodecsWithoutDmosAndRecordsWithThem()
        {
            string[] video = AviEncoder.AllVideoCodecs.Cast<AVCodec>().Select(c => c.Name).ToArray();
            string[] audio = AviEncoder.AllAudioCodecs.Cast<AVCodec>().Select(c => c.Name).ToArray();
            Assert.Equal(new[] { "None", "Stand-in MJPEG Compressor" }, video);
            Assert.Equal(new[] { "None", "Stand-in IMA ADPCM" }, audio);

            AviEncoder encoder = Keep(new AviEncoder(0, 0, (AVCodec)AviEncoder.AllVideoCodecs[1], (AVCodec)AviEncoder.AllAudioCodecs[1]));
            string file = Path.Combine(m_Dir, "capture.avi");
            Assert.True(encoder.Start(file, true));
            encoder.Stop();

            Assert.True(File.Exists(file));
            StreamConfigs settings = encoder.GetSettings();
            Assert.Equal(1, settings.videocodec);
            Assert.Equal(1, settings.audiocodec);
        }

        [Fact]
        public void StartWithOverwriteOffRefusesAnExistingFileAndKeepsIt()
        {
            string file = Path.Combine(m_Dir, "old.avi");
            File.WriteAllText(file, "old");
            AviEncoder avi = Keep(new AviEncoder(0, 0, (AVCodec)AviEncoder.AllVideoCodecs[1], (AVCodec)AviEncoder.AllAudioCodecs[1]));
            Encoder encoder = Keep(new Encoder(1, 1));

            Assert.False(avi.Start(file, false));
            Assert.False(encoder.Start(file, false));
            Assert.False(avi.IsEncoding || encoder.IsEncoding);
            Assert.Equal("old", File.ReadAllText(file));
        }

        [Fact]
        public void SettingsFileFallsBackFieldByFieldAndMatchesConnectorsByName()
        {
            File.WriteAllText(Path.Combine(m_Dir, "settings.xml"),
                "<StreamSettings><Channel>seven</Channel><CountryCode>44</CountryCode>" +
                "<CurrentVideoInputConnector>Video SVideo</CurrentVideoInputConnector>" +
                "<CurrentVideoProfile>Lan Low</CurrentVideoProfile></StreamSettings>");

            Streamer streamer = Keep(new Streamer(Path.Combine(m_Dir, "settings.xml")));

            Assert.Equal(1, streamer.Channel);
            Assert.Equal(44, streamer.CountryCode);
            Assert.Equal("Video SVideo", streamer.CurrentVideoInputConnector.Name);
            Assert.Equal(InputConnectorType.Video_SVideo, streamer.CurrentVideoInputConnector.ConnectorType);
            Assert.Same(VideoProfiles.LAN_Low, streamer.CurrentVideoProfile);
        }

        [Fact]
        public void EncodersKeepTheTunerChannelWhereTheSettingsFileHoldsTheNotSavedMark()
        {
            // -1 is what SaveSettings writes for a device without a tuner.
            string file = Path.Combine(m_Dir, "settings.xml");
            File.WriteAllText(file, "<StreamSettings><Channel>-1</Channel><CountryCode>-1</CountryCode><CurrentTVFormat>16</CurrentTVFormat></StreamSettings>");

            Assert.Equal(4, Keep(new Encoder(file, 0)).Channel);
            Assert.Equal(4, Keep(new AviEncoder(file)).Channel);
        }

        [Fact]
        public void InitRefusesADeviceIndexPastTheListAndASecondInit()
        {
            Exception past = Assert.Throws<Exception>(() => new Streamer(2, 0));
            Assert.Equal("No video capture devices found at that index!", past.Message);

            Streamer streamer = Keep(new Streamer(0, 0));
            Exception again = Assert.Throws<Exception>(() => streamer.Init(0, 0, Path.Combine(m_Dir, "x.asf"), 0, 0));
            Assert.Equal("Allready initialized, error!", again.Message);
        }

        [Fact]
        public void DisposeReleasesTheGraphWhenTheTemporaryFileCannotBeDeleted()
        {
            Streamer streamer = Keep(new Streamer(0, 0));
            Encoder encoder = Keep(new Encoder(1, 1));
            Assert.True(streamer.Start());
            Assert.True(encoder.Start(Path.Combine(m_Dir, "capture.wmv"), true));
            // A folder where a temporary file was cannot be deleted as a file.
            FieldInfo tmpfile = typeof(VideoCapture).GetField("m_tmpfile", BindingFlags.NonPublic | BindingFlags.Instance);
            string[] folders = { (string)tmpfile.GetValue(streamer), (string)tmpfile.GetValue(encoder) };
            foreach (string folder in folders)
            {
                File.Delete(folder);
                Directory.CreateDirectory(folder);
            }

            streamer.Dispose();
            encoder.Dispose();
            foreach (string folder in folders)
                Directory.Delete(folder);

            Assert.False(streamer.IsStreaming);
            Assert.False(encoder.IsEncoding);
        }

        [Fact]
        public void DsErrorTellsADeviceInUseFromOtherFailures()
        {
            const int VFW_E_CANNOT_CONNECT = unchecked((int)0x80040217);
            const int E_FAIL = unchecked((int)0x80004005);

            DeviceInUseException inUse = Assert.Throws<DeviceInUseException>(() => DsError.ThrowExceptionForHR(VFW_E_CANNOT_CONNECT));
            Assert.Equal("Selected capture device is used by another program.", inUse.Message);
            Assert.StartsWith("DirectShow Error: No combination", inUse.InnerException.Message);

            NotSupportedException other = Assert.Throws<NotSupportedException>(() => DsError.ThrowExceptionForHR(E_FAIL));
            Assert.Equal("DirectShow Error: Unspecified error.", other.Message);

            DsError.ThrowExceptionForHR(1);
        }
    }
}

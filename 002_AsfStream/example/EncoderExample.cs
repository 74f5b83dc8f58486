// Example of AsfStream's recording classes: Encoder records the first video and audio devices to a .wmv
// file with its preview window in a form, AviEncoder lists the codecs and records to an .avi file with the
// first of each. Usage: EncoderExample.exe [output folder]
using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using AsfStream;

namespace EncoderExample
{
	class Program
	{
		[STAThread]
		static void Main(string[] args)
		{
			string folder = args.Length > 0 ? args[0] : ".";
			Form owner = new Form();
			owner.Text = "Preview";
			owner.Show();

			Encoder encoder = new Encoder(0, 0);
			encoder.setOwner(owner);
			Console.WriteLine("Preview window: " + encoder.WindowWidth + "x" + encoder.WindowHeight);
			encoder.Start(Path.Combine(folder, "capture.wmv"), true);
			Thread.Sleep(1000);
			encoder.Stop();
			encoder.setOwner(null);
			encoder.Dispose();

			// Index 0 of each list is "None", which records that stream uncompressed.
			foreach (AVCodec codec in AviEncoder.AllVideoCodecs)
				Console.WriteLine("Video codec: " + codec.Name);
			foreach (AVCodec codec in AviEncoder.AllAudioCodecs)
				Console.WriteLine("Audio codec: " + codec.Name);
			AviEncoder avi = new AviEncoder(0, 0, (AVCodec)AviEncoder.AllVideoCodecs[1], (AVCodec)AviEncoder.AllAudioCodecs[1]);
			avi.Start(Path.Combine(folder, "capture.avi"), true);
			Thread.Sleep(1000);
			avi.Stop();
			avi.Dispose();

			Console.WriteLine("Recorded capture.wmv and capture.avi in " + Path.GetFullPath(folder));
			owner.Close();
		}
	}
}

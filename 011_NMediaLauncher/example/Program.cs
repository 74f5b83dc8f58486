// Example of the media launcher: shows the borderless launcher window (drag it by any free surface)
// and prints what it hands back; the exit button at the bottom right closes it with no selection.
using System;
using System.Windows.Forms;
using NMediaLauncher;

static class Program
{
	[STAThread]
	static void Main()
	{
		FormMediaLauncher launcher = new FormMediaLauncher();
		launcher.ReturnMediaSelection += (executable, commandLine, arguments) =>
			Console.WriteLine("Selection: " + (executable ?? "none") + " " + commandLine + " " + arguments);
		launcher.ReturnPreviewSelection += (executable, commandLine, arguments) =>
			Console.WriteLine("Preview: " + (executable ?? "none") + " " + commandLine + " " + arguments);
		Application.Run(launcher);
	}
}

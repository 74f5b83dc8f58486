// Example of the CallaVio library: a side bar of FooBar buttons filters the files of a folder (the first
// argument, else the current one), listed with FileInfoManager's icons, type names and sizes; "LMS
// login..." opens the login window, and the status line shows what MessageHandler reports.
using System;
using System.IO;
using System.Windows.Forms;
using CallaVio;

static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        string folder = args.Length > 0 ? args[0] : Directory.GetCurrentDirectory();
        Form main = new Form { Text = "CallaVio: " + folder, ClientSize = new System.Drawing.Size(560, 380) };
        ListView files = new ListView { Dock = DockStyle.Fill, View = View.Details, SmallImageList = new ImageList() };
        files.Columns.Add("Name", 200);
        files.Columns.Add("Type", 120);
        files.Columns.Add("Size", 90);
        FileInfoManager info = new FileInfoManager(files.SmallImageList, new ImageList());
        Label status = new Label { Dock = DockStyle.Bottom };
        Button login = new Button { Text = "LMS login...", Dock = DockStyle.Top };
        login.Click += delegate { new LmsLogin().ShowDialog(main); };
        // The login reports from its worker thread.
        MessageHandler.Instance.ErrorCodeReceived += code => status.BeginInvoke((Action)(() => status.Text = "LMS: " + code));
        MessageHandler.Instance.MessageCodeReceived += code => status.BeginInvoke((Action)(() => status.Text = "LMS: " + code));

        FooBar bar = new FooBar { Dock = DockStyle.Left };
        foreach (string name in new[] { "All files", "Web files", "Media files" })
        {
            bar.AddButton(new FooBarButton { Text = name });
        }
        bar.FooBarClick += delegate
        {
            files.Items.Clear();
            foreach (string file in Directory.GetFiles(folder))
            {
                if (!info.isFilteredFile(bar.GetSelectedButton().Index, Path.GetExtension(file))) continue;
                ListViewItem item = files.Items.Add(Path.GetFileName(file), info.getSmallIconIndByFileName(file));
                item.SubItems.Add(info.getFileTypeDescription(file));
                item.SubItems.Add(info.getFixedFileSize(new FileInfo(file).Length));
            }
        };
        main.Controls.AddRange(new Control[] { files, bar, login, status });
        Application.Run(main);
    }
}

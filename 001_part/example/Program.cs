// Example of the AdminTool dialogs: a window whose buttons open the about box, the password input
// and the text view, and that shows XorCipher's output for the text typed in it.
using System;
using System.Text;
using System.Windows.Forms;

static class Program
{
 [STAThread]
 static void Main()
 {
  Application.EnableVisualStyles();
  Form main = new Form { Text = "AdminTool dialogs", ClientSize = new System.Drawing.Size( 420, 150 ) };
  FlowLayoutPanel panel = new FlowLayoutPanel { Dock = DockStyle.Fill };
  Label result = new Label { AutoSize = true };
  TextBox data = new TextBox { Text = "secret", Width = 120 };

  AddButton( panel, "About...", () => result.Text = "About: " + new AboutForm().ShowDialog( main ) );
  AddButton( panel, "Password...", () => result.Text = "Password: " + new InputForm().ShowDialog( main ) );
  AddButton( panel, "Text view...", () => new TextViewForm().Show( main ) );
  AddButton( panel, "XorCipher", () =>
   result.Text = BitConverter.ToString( XorCipher.Apply( new byte[] { 7, 1, 9 }, Encoding.UTF8.GetBytes( data.Text ) ) ) );
  panel.Controls.Add( data );
  panel.Controls.Add( result );
  main.Controls.Add( panel );
  Application.Run( main );
 }

 static void AddButton( Control parent, string text, Action click )
 {
  Button button = new Button { Text = text, AutoSize = true };
  button.Click += delegate { click(); };
  parent.Controls.Add( button );
 }
}

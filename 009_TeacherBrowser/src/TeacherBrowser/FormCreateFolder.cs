/*
 * Dialog form that asks for a folder name and reports it through eReturnFolderName_Event. The
 * Create button, or Enter in the text box, raises the event with the box's text and then closes
 * the form; Cancel closes it without raising anything. The constructor's argument replaces the
 * caption set during layout.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
namespace TeacherBrowser
{
	/// <summary>
	/// Create new folder dialog form
	/// </summary>
	public class FormCreateFolder : Form
	{
		public delegate void delegateReturnFolderName_Event(string aFolderName);
		
		private delegateReturnFolderName_Event returnFolderNameHandler;
		
		public Label labelFolderName;
		public Button buttonCreateFolder;
		public Button buttonCancel;
		private TextBox textBoxFolder;
		private System.ComponentModel.Container components;
		
		public FormCreateFolder(string aFormName)
		{
			bool ok = false;
			try
			{
				this.InitializeComponent();
				this.Text = aFormName;
				ok = true;
			}
			finally
			{
				// If layout or setting the caption throws, the partly built form is disposed
				// before the exception leaves the constructor.
				if (!ok)
				{
					base.Dispose(true);
				}
			}
		}
		
		private void Dispose_m()
		{
			if (components != null)
			{
				System.ComponentModel.Container disposable = components;
				if (disposable != null)
				{
					((System.IDisposable)disposable).Dispose();
				}
			}
			System.GC.KeepAlive(this);
		}
		
		public event delegateReturnFolderName_Event eReturnFolderName_Event
		{
			// These accessors lock on the instance, so concurrent subscribe and unsubscribe calls
			// do not lose each other's delegates.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.returnFolderNameHandler = ((delegateReturnFolderName_Event)(global::System.Delegate.Combine(this.returnFolderNameHandler, value)));
				System.GC.KeepAlive(this);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.returnFolderNameHandler = ((delegateReturnFolderName_Event)(global::System.Delegate.Remove(this.returnFolderNameHandler, value)));
				System.GC.KeepAlive(this);
			}
		}
		
		protected void raise_eReturnFolderName_Event(string value0)
		{
			delegateReturnFolderName_Event handler = null;
			// The local copy means a handler removed after the null check cannot leave a null to
			// invoke.
			handler = this.returnFolderNameHandler;
			if (handler != null)
			{
				handler(value0);
			}
		}
		
		/// <summary>
		/// Code generated method for designer suppor.
		/// WARNING: Do not modify the content of this method with the code editor!
		/// </summary>
		void InitializeComponent()
		{
			this.labelFolderName = new Label();
			this.textBoxFolder = new TextBox();
			this.buttonCreateFolder = new Button();
			this.buttonCancel = new Button();
			this.SuspendLayout();
			//
			// labelFolderName
			// 
			this.labelFolderName.Location = new Point(8, 8);
			this.labelFolderName.Name = "labelFolderName";
			this.labelFolderName.Size = new Size(72, 16);
			this.labelFolderName.TabIndex = 0;
			this.labelFolderName.Text = "Folder name";
			// 
			// textBoxFolder
			// 
			this.textBoxFolder.Location = new Point(8, 24);
			this.textBoxFolder.Name = "textBoxFolder";
			this.textBoxFolder.Size = new Size(144, 20);
			this.textBoxFolder.TabIndex = 1;
			this.textBoxFolder.Text = "";
			this.textBoxFolder.KeyPress += new KeyPressEventHandler(this.textBoxFolder_KeyPress);
			
			// 
			// buttonCreateFolder
			// 
			this.buttonCreateFolder.Location = new Point(8, 56);
			this.buttonCreateFolder.Name = "buttonCreateFolder";
			this.buttonCreateFolder.Size = new Size(64, 23);
			this.buttonCreateFolder.TabIndex = 2;
			this.buttonCreateFolder.Text = "Create";
			this.buttonCreateFolder.Click += new EventHandler(this.buttonCreateFolder_Click);
			
			// 
			// buttonCancel
			// 
			this.buttonCancel.Location = new Point(88, 56);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new Size(64, 23);
			this.buttonCancel.TabIndex = 3;
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.Click += new EventHandler(this.buttonCancel_Click);
			
			// 
			// FormCreateFolder
			// 
			this.AutoScaleBaseSize = new Size(5, 13);
			this.ClientSize = new Size(160, 86);
			this.ControlBox = false;
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonCreateFolder);
			this.Controls.Add(this.textBoxFolder);
			this.Controls.Add(this.labelFolderName);
			this.MaximizeBox = false;
			this.MaximumSize = new Size(168, 120);
			this.MinimizeBox = false;
			this.MinimumSize = new Size(168, 120);
			this.Name = "FormCreateFolder";
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Create new folder";
			this.ResumeLayout(false);
		}
		
		private void buttonCreateFolder_Click(object sender, EventArgs e)
		{
			// The text is sent as typed, without trimming, so an empty box raises the event with
			// an empty string.
			this.raise_eReturnFolderName_Event(this.textBoxFolder.Text);
			this.Close();
		}
		
		private void textBoxFolder_KeyPress(object sender, KeyPressEventArgs e)
		{
			// A carriage return is the character produced by the Enter key.
			if (e.KeyChar == '\x000D')
			{
				this.buttonCreateFolder_Click(sender, e);
			}
		}
		
		private void buttonCancel_Click(object sender, EventArgs e)
		{
			this.Close();
		}
		
		[HandleProcessCorruptedStateExceptions]
		protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
		{
			if (A_0)
			{
				try
				{
					this.Dispose_m();
				}
				finally
				{
					// The finally block lets the base form release its controls even if component
					// cleanup throws.
					base.Dispose(true);
				}
			}
			else
			{
				base.Dispose(false);
			}
		}
	}
}

/*
 * Shows a borderless window with a fixed size of 584 by 672. It has a header, a footer, main menu
 * and activity menu panels, and an option strip, with images taken from a bitmap library. Pressing
 * the left button on the form or on any of these panels lets the user drag the window: every
 * MouseDown, MouseMove and MouseUp handler shares the same drag fields. Paint clips the window to
 * a rounded rectangle. The exit button raises ReturnMediaSelection and then closes. Two more
 * events are offered to listeners through their raise methods.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace NMediaLauncher{
	public partial class FormMediaLauncher : System.Windows.Forms.Form{
		
		#region "Windows Form Designer generated code"

		/// <summary>
		/// Exit and back boxes sit almost on top of each other (x 520 and 523), so only one may be
		/// visible at a time; Confirm and Preview start hidden, and equal minimum and maximum sizes
		/// keep the window from being resized.
		/// </summary>
		private void InitializeComponent(){
			this.panelMainMenu = new System.Windows.Forms.Panel();
			this.panelActivityMenu = new System.Windows.Forms.Panel();
			this.panel3 = new System.Windows.Forms.Panel();
			this.labelSelectedSubject = new System.Windows.Forms.Label();
			this.labelSubjectHeader = new System.Windows.Forms.Label();
			this.labelMenu = new System.Windows.Forms.Label();
			this.panelFooter = new System.Windows.Forms.Panel();
			this.pictureBoxPreview = new System.Windows.Forms.PictureBox();
			this.pictureBoxConfirm = new System.Windows.Forms.PictureBox();
			this.pictureBoxBack = new System.Windows.Forms.PictureBox();
			this.pictureBoxExit = new System.Windows.Forms.PictureBox();
			this.panelHeader = new System.Windows.Forms.Panel();
			this.labelMediaName = new System.Windows.Forms.Label();
			this.labelMenuHeader = new System.Windows.Forms.Label();
			this.panelOption = new System.Windows.Forms.Panel();
			this.panelFooter.SuspendLayout();
			this.panelHeader.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelMainMenu
			// 
			this.panelMainMenu.AutoScroll = true;
			this.panelMainMenu.BackColor = System.Drawing.Color.Yellow;
			this.panelMainMenu.Location = new System.Drawing.Point(112, 85);
			this.panelMainMenu.Name = "panelMainMenu";
			this.panelMainMenu.Size = new System.Drawing.Size(408, 451);
			this.panelMainMenu.TabIndex = 0;
			this.panelMainMenu.MouseUp += new System.Windows.Forms.MouseEventHandler(this.panelMainMenu_MouseUp);
			this.panelMainMenu.MouseMove += new System.Windows.Forms.MouseEventHandler(this.panelMainMenu_MouseMove);
			this.panelMainMenu.MouseDown += new System.Windows.Forms.MouseEventHandler(this.panelMainMenu_MouseDown);
			// 
			// panelActivityMenu
			// 
			this.panelActivityMenu.AutoScroll = true;
			this.panelActivityMenu.BackColor = System.Drawing.Color.Yellow;
			this.panelActivityMenu.Location = new System.Drawing.Point(192, 85);
			this.panelActivityMenu.Name = "panelActivityMenu";
			this.panelActivityMenu.Size = new System.Drawing.Size(280, 440);
			this.panelActivityMenu.TabIndex = 1;
			this.panelActivityMenu.MouseUp += new System.Windows.Forms.MouseEventHandler(this.panelActivityMenu_MouseUp);
			this.panelActivityMenu.MouseMove += new System.Windows.Forms.MouseEventHandler(this.panelActivityMenu_MouseMove);
			this.panelActivityMenu.MouseDown += new System.Windows.Forms.MouseEventHandler(this.panelActivityMenu_MouseDown);
			// 
			// panel3
			// 
			this.panel3.Location = new System.Drawing.Point(8, 8);
			this.panel3.Name = "panel3";
			this.panel3.Size = new System.Drawing.Size(8, 24);
			this.panel3.TabIndex = 2;
			this.panel3.Visible = false;
			// 
			// labelSelectedSubject
			// 
			this.labelSelectedSubject.AutoSize = true;
			this.labelSelectedSubject.BackColor = System.Drawing.Color.Transparent;
			this.labelSelectedSubject.Font = new System.Drawing.Font("Comic Sans MS", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelSelectedSubject.Location = new System.Drawing.Point(40, 32);
			this.labelSelectedSubject.Name = "labelSelectedSubject";
			this.labelSelectedSubject.Size = new System.Drawing.Size(0, 26);
			this.labelSelectedSubject.TabIndex = 6;
			// 
			// labelSubjectHeader
			// 
			this.labelSubjectHeader.AutoSize = true;
			this.labelSubjectHeader.BackColor = System.Drawing.Color.Transparent;
			this.labelSubjectHeader.Font = new System.Drawing.Font("Comic Sans MS", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelSubjectHeader.Location = new System.Drawing.Point(40, 8);
			this.labelSubjectHeader.Name = "labelSubjectHeader";
			this.labelSubjectHeader.Size = new System.Drawing.Size(149, 26);
			this.labelSubjectHeader.TabIndex = 7;
			this.labelSubjectHeader.Text = "Selected activity:";
			// 
			// labelMenu
			// 
			this.labelMenu.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelMenu.Location = new System.Drawing.Point(8, 8);
			this.labelMenu.Name = "labelMenu";
			this.labelMenu.Size = new System.Drawing.Size(184, 16);
			this.labelMenu.TabIndex = 8;
			this.labelMenu.Text = "Main menu";
			// 
			// panelFooter
			// 
			this.panelFooter.Controls.Add(this.pictureBoxPreview);
			this.panelFooter.Controls.Add(this.pictureBoxConfirm);
			this.panelFooter.Controls.Add(this.pictureBoxBack);
			this.panelFooter.Controls.Add(this.pictureBoxExit);
			this.panelFooter.Controls.Add(this.labelSelectedSubject);
			this.panelFooter.Controls.Add(this.labelSubjectHeader);
			this.panelFooter.Controls.Add(this.panel3);
			this.panelFooter.Location = new System.Drawing.Point(0, 607);
			this.panelFooter.Name = "panelFooter";
			this.panelFooter.Size = new System.Drawing.Size(587, 65);
			this.panelFooter.TabIndex = 9;
			this.panelFooter.MouseUp += new System.Windows.Forms.MouseEventHandler(this.panelFooter_MouseUp);
			this.panelFooter.MouseMove += new System.Windows.Forms.MouseEventHandler(this.panelFooter_MouseMove);
			this.panelFooter.MouseDown += new System.Windows.Forms.MouseEventHandler(this.panelFooter_MouseDown);
			// 
			// pictureBoxPreview
			// 
			this.pictureBoxPreview.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxPreview.Location = new System.Drawing.Point(422, 16);
			this.pictureBoxPreview.Name = "pictureBoxPreview";
			this.pictureBoxPreview.Size = new System.Drawing.Size(84, 39);
			this.pictureBoxPreview.TabIndex = 12;
			this.pictureBoxPreview.TabStop = false;
			this.pictureBoxPreview.Visible = false;
			this.pictureBoxPreview.Click += new System.EventHandler(this.pictureBoxPreview_Click);
			// 
			// pictureBoxConfirm
			// 
			this.pictureBoxConfirm.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxConfirm.Location = new System.Drawing.Point(322, 16);
			this.pictureBoxConfirm.Name = "pictureBoxConfirm";
			this.pictureBoxConfirm.Size = new System.Drawing.Size(84, 39);
			this.pictureBoxConfirm.TabIndex = 11;
			this.pictureBoxConfirm.TabStop = false;
			this.pictureBoxConfirm.Visible = false;
			this.pictureBoxConfirm.Click += new System.EventHandler(this.pictureBoxConfirm_Click);
			// 
			// pictureBoxBack
			// 
			this.pictureBoxBack.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxBack.Location = new System.Drawing.Point(523, 16);
			this.pictureBoxBack.Name = "pictureBoxBack";
			this.pictureBoxBack.Size = new System.Drawing.Size(40, 40);
			this.pictureBoxBack.TabIndex = 9;
			this.pictureBoxBack.TabStop = false;
			this.pictureBoxBack.Click += new System.EventHandler(this.pictureBoxBack_Click);
			// 
			// pictureBoxExit
			// 
			this.pictureBoxExit.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxExit.Location = new System.Drawing.Point(520, 16);
			this.pictureBoxExit.Name = "pictureBoxExit";
			this.pictureBoxExit.Size = new System.Drawing.Size(40, 40);
			this.pictureBoxExit.TabIndex = 8;
			this.pictureBoxExit.TabStop = false;
			this.pictureBoxExit.Click += new System.EventHandler(this.pictureBoxExit_Click);
			// 
			// panelHeader
			// 
			this.panelHeader.Controls.Add(this.labelMediaName);
			this.panelHeader.Controls.Add(this.labelMenuHeader);
			this.panelHeader.Location = new System.Drawing.Point(0, 0);
			this.panelHeader.Name = "panelHeader";
			this.panelHeader.Size = new System.Drawing.Size(587, 85);
			this.panelHeader.TabIndex = 10;
			this.panelHeader.MouseUp += new System.Windows.Forms.MouseEventHandler(this.panelHeader_MouseUp);
			this.panelHeader.MouseMove += new System.Windows.Forms.MouseEventHandler(this.panelHeader_MouseMove);
			this.panelHeader.MouseDown += new System.Windows.Forms.MouseEventHandler(this.panelHeader_MouseDown);
			// 
			// labelMediaName
			// 
			this.labelMediaName.AutoSize = true;
			this.labelMediaName.BackColor = System.Drawing.Color.Transparent;
			this.labelMediaName.Font = new System.Drawing.Font("Comic Sans MS", 16F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelMediaName.ForeColor = System.Drawing.Color.Yellow;
			this.labelMediaName.Location = new System.Drawing.Point(64, 13);
			this.labelMediaName.Name = "labelMediaName";
			this.labelMediaName.Size = new System.Drawing.Size(0, 33);
			this.labelMediaName.TabIndex = 1;
			// 
			// labelMenuHeader
			// 
			this.labelMenuHeader.AutoSize = true;
			this.labelMenuHeader.BackColor = System.Drawing.Color.Transparent;
			this.labelMenuHeader.Font = new System.Drawing.Font("Comic Sans MS", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelMenuHeader.Location = new System.Drawing.Point(65, 52);
			this.labelMenuHeader.Name = "labelMenuHeader";
			this.labelMenuHeader.Size = new System.Drawing.Size(89, 26);
			this.labelMenuHeader.TabIndex = 0;
			this.labelMenuHeader.Text = "Main menu";
			// 
			// panelOption
			// 
			this.panelOption.AutoScroll = true;
			this.panelOption.Location = new System.Drawing.Point(71, 544);
			this.panelOption.Name = "panelOption";
			this.panelOption.Size = new System.Drawing.Size(473, 56);
			this.panelOption.TabIndex = 11;
			this.panelOption.MouseUp += new System.Windows.Forms.MouseEventHandler(this.panelOption_MouseUp);
			this.panelOption.MouseMove += new System.Windows.Forms.MouseEventHandler(this.panelOption_MouseMove);
			this.panelOption.MouseDown += new System.Windows.Forms.MouseEventHandler(this.panelOption_MouseDown);
			// 
			// FormMediaLauncher
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.BackColor = System.Drawing.Color.Yellow;
			this.ClientSize = new System.Drawing.Size(584, 672);
			this.ControlBox = false;
			this.Controls.Add(this.panelMainMenu);
			this.Controls.Add(this.panelOption);
			this.Controls.Add(this.panelHeader);
			this.Controls.Add(this.panelFooter);
			this.Controls.Add(this.labelMenu);
			this.Controls.Add(this.panelActivityMenu);
			this.ForeColor = System.Drawing.Color.Black;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.MaximumSize = new System.Drawing.Size(584, 672);
			this.MinimumSize = new System.Drawing.Size(584, 672);
			this.Name = "FormMediaLauncher";
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "FormMediaLauncher";
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.FormMediaLauncher_MouseDown);
			this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.FormMediaLauncher_MouseUp);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.FormMediaLauncher_Paint);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.FormMediaLauncher_MouseMove);
			this.panelFooter.ResumeLayout(false);
			this.panelHeader.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		// NOTE: The following procedure is required by the Windows Form Designer
		// It can be modified using the Windows Form Designer.  
		// Do not modify it using the code editor.
		private System.ComponentModel.Container components;

		#endregion


		#region "private variable"

		private string iXmlSubject;
		private string iXmlLevel;
		private string iXmlTask;
		
		private string iFormat;
		private string iType;
		private string iId;
		private string iLabel;
		private string iDescription;
		private string iCopyright;
		private string iInfo;
		
		private string iCommandline;
		private string iCmdarguments;
		private string iMediaExecutable;

		private string iModeChange;

		private string gXmlFile;

		public ArrayList MainMenuItemList;
		public ArrayList OptionList;

		public ArrayList MainMenuItemLevelList;
		public ArrayList ActivityItemList;

		private string iActivityTag;

		private string iOptionCommands;
		#endregion

		/// <summary>
		/// Screen position of the mouse at the last drag step; each move measures its offset from
		/// here.
		/// </summary>
		private Point MouseCurrentPos;
		private Point MouseNewPos;

		/// <summary>
		/// Window location that matches MouseCurrentPos; updated together with it on each drag
		/// step.
		/// </summary>
		private Point formPos;
		private Point formNewPos;

		/// <summary>
		/// True between a left-button press and release on any drag surface; every MouseMove
		/// handler moves the window only while it is set.
		/// </summary>
		private bool iMouseDown;

		/// <summary>
		/// Created in the constructor before LoadUIComponentGraphics reads images from it.
		/// </summary>
		private BitMapLibrary.BitMapLibraryControl bmpLibrary;

		private System.Windows.Forms.Panel panelHeader;
		private System.Windows.Forms.Form MainForm;
		private System.Windows.Forms.Panel panelMainMenu;
		private System.Windows.Forms.Panel panelActivityMenu;
		private System.Windows.Forms.Label labelSubjectHeader;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Label labelSelectedSubject;
		private System.Windows.Forms.Label labelMenuHeader;
		private System.Windows.Forms.Label labelMediaName;
		private System.Windows.Forms.Panel panelOption;
		private System.Windows.Forms.Label labelMenu;
		private System.Windows.Forms.PictureBox pictureBoxExit;
		private System.Windows.Forms.PictureBox pictureBoxBack;
		private System.Windows.Forms.PictureBox pictureBoxConfirm;
		private System.Windows.Forms.PictureBox pictureBoxPreview;
		private System.Windows.Forms.Panel panelFooter;

		/// <summary>
		/// Order matters: controls must exist before images are assigned, and bmpLibrary must be
		/// created before LoadUIComponentGraphics uses it; SetUIComponents then re-anchors header
		/// and footer.
		/// </summary>
		public FormMediaLauncher(){
			InitializeComponent();
			MainForm = this;
			bmpLibrary = new BitMapLibrary.BitMapLibraryControl();
			LoadUIComponentGraphics();
			SetUIComponents();
		}

		protected override void Dispose(bool disposing){
			if( disposing ){
				if (components != null){
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		/// <summary>
		/// Ends with SetExitButton(true), so the window opens with exit shown and back hidden.
		/// </summary>
		private void LoadUIComponentGraphics(){
			panelFooter.BackgroundImage = bmpLibrary.get_Image(BitMapLibrary.Bitmaplibrary.bitmaplibrary_footer);
			panelHeader.BackgroundImage = bmpLibrary.get_Image(BitMapLibrary.Bitmaplibrary.bitmaplibrary_header);
			pictureBoxExit.Image = bmpLibrary.get_Image(BitMapLibrary.Bitmaplibrary.bitmaplibrary_exit);
			pictureBoxBack.Image = bmpLibrary.get_Image(BitMapLibrary.Bitmaplibrary.bitmaplibrary_back);
			pictureBoxConfirm.Image = bmpLibrary.get_Image(BitMapLibrary.Bitmaplibrary.bitmaplibrary_confirm);
			pictureBoxPreview.Image = bmpLibrary.get_Image(BitMapLibrary.Bitmaplibrary.bitmaplibrary_preview);

			SetExitButton(true);
		}

		/// <summary>
		/// Shows exit and hides back, or the reverse; SetExitButton(false) has the same effect as
		/// SetBackButton(true).
		/// </summary>
		private void SetExitButton(bool Value){
			pictureBoxExit.Visible = Value;
			pictureBoxBack.Visible = !(Value);
		}

		private void SetBackButton(bool Value){
			pictureBoxBack.Visible = Value;
			pictureBoxExit.Visible = !(Value);
		}

		/// <summary>
		/// Pins the footer to the bottom edge: with Height 672 and a footer 65 high, it lands at y
		/// 607, matching the designer value.
		/// </summary>
		private void SetUIComponents(){
			Point p = new Point(0, this.Height - panelFooter.Height);
			panelFooter.Location = p;
			p = new Point(0, 0);
			panelHeader.Location = p;
		}

		/// <summary>
		/// Assumes the sender is a Label; greys it while hovered.
		/// </summary>
		private void ActivityLabel_MouseEnter(object sender, EventArgs e){
			Label label = sender as Label;
			label.ForeColor = Color.Gray;
		}

		/// <summary>
		/// Recolours every label in ActivityItemList, not just the sender: index 0 red, 1 blue, 2
		/// green, all later ones orange (253,111,25).
		/// </summary>
		private void ActivityLabel_MouseLeave(object sender, EventArgs e){
			for(int i = 0; i < ActivityItemList.Count; i++){
				if(i==0){
					(ActivityItemList[0] as Label).ForeColor = Color.Red;
				}else if(i==1){
					(ActivityItemList[1] as Label).ForeColor = Color.Blue;
				}else if(i==2){
					(ActivityItemList[2] as Label).ForeColor = Color.Green;
				}else{
					(ActivityItemList[i] as Label).ForeColor = Color.FromArgb(253,111, 25);
				}
			}
		}

		/// <summary>
		/// Restores the same orange used for activity labels past index 2.
		/// </summary>
		private void LevelLabel_MouseLeave(object sender, EventArgs e){
			Label label = sender as Label;
			label.ForeColor = Color.FromArgb(253,111, 25);
		}

		private void LevelLabel_MouseEnter(object sender, EventArgs e){
			Label label = sender as Label;
			label.ForeColor = Color.Gray;
		}

		/// <summary>
		/// Starts a drag: records the screen mouse position and the current window location as the
		/// baseline.
		/// </summary>
		private void panelActivityMenu_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = true;
				MouseCurrentPos = Control.MousePosition;
				formPos = this.Location;
				this.Cursor = System.Windows.Forms.Cursors.SizeAll;
			}
		}

		/// <summary>
		/// The cursor resets on any button release, but only a left release ends the drag.
		/// </summary>
		private void panelActivityMenu_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = false;
			}
			this.Cursor = System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Moves the window by the mouse offset. With the press at (100,200), the window at (50,60)
		/// and the mouse now at (110,195): dX=10, dY=-5, and the window goes to (60,55). The
		/// baseline then advances, so each step adds only the newest offset. Screen coordinates are
		/// used because client-relative ones would shift as the window moves.
		/// </summary>
		private void panelActivityMenu_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e){
			if (iMouseDown == true){
				MouseNewPos = Control.MousePosition;
				int dX = MouseNewPos.X - MouseCurrentPos.X;
				formNewPos.X = formPos.X + dX;
				int dY = MouseNewPos.Y - MouseCurrentPos.Y;
				formNewPos.Y = formPos.Y + dY;
				Location = formNewPos;
				formPos = formNewPos;
				MouseCurrentPos = MouseNewPos;
			}
		}

		/// <summary>
		/// Same drag start as the activity menu, for the main menu panel.
		/// </summary>
		private void panelMainMenu_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = true;
				MouseCurrentPos = Control.MousePosition;
				formPos = this.Location;
				this.Cursor = System.Windows.Forms.Cursors.SizeAll;
			}
		}

		private void panelMainMenu_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = false;
			}
			this.Cursor = System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Same incremental drag step as panelActivityMenu_MouseMove.
		/// </summary>
		private void panelMainMenu_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e){
			if (iMouseDown == true){
				MouseNewPos = Control.MousePosition;
				int dX = MouseNewPos.X - MouseCurrentPos.X;
				formNewPos.X = formPos.X + dX;
				int dY = MouseNewPos.Y - MouseCurrentPos.Y;
				formNewPos.Y = formPos.Y + dY;
				Location = formNewPos;
				formPos = formNewPos;
				MouseCurrentPos = MouseNewPos;
			}
		}

		/// <summary>
		/// Footer drag start; clicks on its picture boxes go to their own Click handlers instead.
		/// </summary>
		private void panelFooter_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = true;
				MouseCurrentPos = Control.MousePosition;
				formPos = this.Location;
				this.Cursor = System.Windows.Forms.Cursors.SizeAll;
			}
		}

		private void panelFooter_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = false;
			}
			this.Cursor = System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Same incremental drag step, driven from the footer.
		/// </summary>
		private void panelFooter_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e){
			if (iMouseDown == true){
				MouseNewPos = Control.MousePosition;
				int dX = MouseNewPos.X - MouseCurrentPos.X;
				formNewPos.X = formPos.X + dX;
				int dY = MouseNewPos.Y - MouseCurrentPos.Y;
				formNewPos.Y = formPos.Y + dY;
				Location = formNewPos;
				formPos = formNewPos;
				MouseCurrentPos = MouseNewPos;
			}
		}

		/// <summary>
		/// Header drag start; this serves as the window's title bar, since the form has no border.
		/// </summary>
		private void panelHeader_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = true;
				MouseCurrentPos = Control.MousePosition;
				formPos = this.Location;
				this.Cursor = System.Windows.Forms.Cursors.SizeAll;
			}
		}

		private void panelHeader_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = false;
			}
			this.Cursor = System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Same incremental drag step, driven from the header.
		/// </summary>
		private void panelHeader_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e){
			if (iMouseDown == true){
				MouseNewPos = Control.MousePosition;
				int dX = MouseNewPos.X - MouseCurrentPos.X;
				formNewPos.X = formPos.X + dX;
				int dY = MouseNewPos.Y - MouseCurrentPos.Y;
				formNewPos.Y = formPos.Y + dY;
				Location = formNewPos;
				formPos = formNewPos;
				MouseCurrentPos = MouseNewPos;
			}
		}

		/// <summary>
		/// Option strip drag start.
		/// </summary>
		private void panelOption_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = true;
				MouseCurrentPos = Control.MousePosition;
				formPos = this.Location;
				this.Cursor = System.Windows.Forms.Cursors.SizeAll;
			}
		}

		private void panelOption_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = false;
			}
			this.Cursor = System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Same incremental drag step, driven from the option strip.
		/// </summary>
		private void panelOption_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e){
			if (iMouseDown == true){
				MouseNewPos = Control.MousePosition;
				int dX = MouseNewPos.X - MouseCurrentPos.X;
				formNewPos.X = formPos.X + dX;
				int dY = MouseNewPos.Y - MouseCurrentPos.Y;
				formNewPos.Y = formPos.Y + dY;
				Location = formNewPos;
				formPos = formNewPos;
				MouseCurrentPos = MouseNewPos;
			}
		}

		/// <summary>
		/// Drag start for the bare form area not covered by panels.
		/// </summary>
		private void FormMediaLauncher_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = true;
				MouseCurrentPos = Control.MousePosition;
				formPos = this.Location;
				this.Cursor = System.Windows.Forms.Cursors.SizeAll;
			}
		}

		private void FormMediaLauncher_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e){
			if (e.Button == MouseButtons.Left){
				iMouseDown = false;
			}
			this.Cursor = System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Same incremental drag step, driven from the form itself.
		/// </summary>
		private void FormMediaLauncher_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e){
			if (iMouseDown == true){
				MouseNewPos = Control.MousePosition;
				int dX = MouseNewPos.X - MouseCurrentPos.X;
				formNewPos.X = formPos.X + dX;
				int dY = MouseNewPos.Y - MouseCurrentPos.Y;
				formNewPos.Y = formPos.Y + dY;
				Location = formNewPos;
				formPos = formNewPos;
				MouseCurrentPos = MouseNewPos;
			}
		}

		/// <summary>
		/// Builds a closed path of four edges joined by quarter arcs of radius 4 and assigns it as
		/// the window Region on every paint.
		/// </summary>
		private void FormMediaLauncher_Paint(object sender, System.Windows.Forms.PaintEventArgs e){
			int Width = Size.Width;
			int Height = Size.Height;

			const int Radius = 4;
			const int Diameter = 8;

			Graphics g = e.Graphics;
			g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;

			System.Drawing.Drawing2D.GraphicsPath gfxPath = new System.Drawing.Drawing2D.GraphicsPath();

			// Left edge of the right-hand corner arcs: for width 584 this is 576, so the top edge
			// runs from x 4 to 576 and the arc spans 576 to 584.
			float X1 = Width - Diameter;
			gfxPath.AddLine(Radius, 0.0F, X1, 0.0F);
			gfxPath.AddArc(X1, 0.0F, Diameter, Diameter, 270.0F, 90.0F);

			// Top edge of the bottom corner arcs: 672 - 8 = 664.
			float Y1 = Height - Diameter;
			gfxPath.AddLine(Width, Diameter - Radius, Width, Y1);
			gfxPath.AddArc(X1, Y1, Diameter, Diameter, 0.0F, 90.0F);

			gfxPath.AddLine(X1, Height, Diameter - Radius, Height);
			gfxPath.AddArc(0.0F, Y1, Diameter, Diameter, 90.0F, 90.0F);

			gfxPath.AddLine(0.0F, Y1, 0.0F, Diameter - Radius);
			gfxPath.AddArc(0.0F, 0.0F, Diameter, Diameter, 180.0F, 90.0F);

			gfxPath.CloseFigure();

			// The Region limits both the drawn and the clickable area of the window to the rounded
			// shape.
			this.Region = new Region(gfxPath);

			Pen pen = new Pen(Color.Transparent, Radius * 2);
			g.DrawPath(pen, gfxPath);
			pen.Dispose();
			gfxPath.Dispose();
		}

		/// <summary>
		/// Raises ReturnMediaSelection with all three arguments null before Close, so listeners are
		/// notified while the form is still open.
		/// </summary>
		private void pictureBoxExit_Click(object sender, System.EventArgs e){
			raise_ReturnMediaSelection(null, null, null);
			this.Close();
		}

		//===============
		//Implement event
		//===============
		public event __Delegate_ReturnMediaSelection ReturnMediaSelection;
		/// <summary>
		/// Carries the executable, command line and arguments to listeners.
		/// </summary>
		public delegate void __Delegate_ReturnMediaSelection(string executable, string commandLine, string arguments);
		/// <summary>
		/// The null check skips raising when nobody has subscribed; invoking a null delegate would
		/// throw NullReferenceException.
		/// </summary>
		protected void raise_ReturnMediaSelection(string executable, string commandLine, string arguments){
			if(ReturnMediaSelection != null) ReturnMediaSelection(executable, commandLine, arguments);
		}

		//===============
		//Implement event
		//===============
		public event __Delegate_ReturnMediaLauncherInitialized ReturnMediaLauncherInitialized;
		/// <summary>
		/// Reports whether setup succeeded, together with an error code.
		/// </summary>
		public delegate void __Delegate_ReturnMediaLauncherInitialized(bool initialized, TMediaLauncherErrorCode errorCode);
		protected void raise_ReturnMediaLauncherInitialized(bool initialized, TMediaLauncherErrorCode errorCode){
			if(ReturnMediaLauncherInitialized != null) ReturnMediaLauncherInitialized(initialized, errorCode);
		}
		
		//===============
		//Implement event
		//===============
		public event __Delegate_ReturnPreviewSelection ReturnPreviewSelection;
		/// <summary>
		/// Same signature as the media selection event, raised separately for previews.
		/// </summary>
		public delegate void __Delegate_ReturnPreviewSelection(string executable, string commandLine, string arguments);
		protected void raise_ReturnPreviewSelection(string executable, string commandLine, string arguments){
			if(ReturnPreviewSelection != null) ReturnPreviewSelection(executable, commandLine, arguments);
		}
	}
}

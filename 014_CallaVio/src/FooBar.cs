/*
 * Stacks FooBarButton controls vertically in a docked panel and keeps one highlighted: every
 * button click runs through one handler that toggles the clicked button on and the rest off, then
 * raises FooBarClick with the clicked button as sender. AddButton tracks the stack height and
 * button width, which FixClientSize uses to size the bar around the stack.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;

namespace CallaVio
{
	public class FooBar : System.Windows.Forms.UserControl
    {
        private System.ComponentModel.Container components = null;

        private System.Windows.Forms.Panel pnlBar;
        private ArrayList buttons;
        private int buttonY = 0;
        private int buttonWidth = 88;
        private FooBarButton selectedFooBarButton = null;
        public event System.EventHandler FooBarClick = null;

        public FooBar()
        {
            InitializeComponent();
            buttons = new ArrayList();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        public void AddButton(FooBarButton button)
        {
            // Index is the button's position in the stack, counted before it is appended.
            button.Index = buttons.Count;
            button.Click += new System.EventHandler(this.fooBarButtonClickHandler);
            buttons.Add(button);
            // Each button sits below the previous one: three 72-pixel buttons land at y 0, 72 and
            // 144, leaving buttonY at 216.
            button.Location = new System.Drawing.Point(-1, buttonY);
            buttonY += button.Size.Height;
            // Width comes from the last button added.
            buttonWidth = button.Size.Width-1;
            pnlBar.Controls.Add(button);
        }

        /// <summary>
        /// buttonWidth and the selected button keep their old values after clearing.
        /// </summary>
        public void Clean()
        {
            buttons.Clear();
            pnlBar.Controls.Clear();
            buttonY = 0;
        }

        public void FixClientSize()
        {
            // Adds a 4-pixel margin to the stack, so 216 pixels of buttons give a client height of
            // 220.
            this.SetClientSizeCore(buttonWidth+4, buttonY+4);
            
        }

        public int GetButtonsCount()
        {
            return buttons.Count;
        }

        public FooBarButton GetSelectedButton()
        {
            return selectedFooBarButton;
        }



        private void InitializeComponent()
        {
            this.pnlBar = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // pnlBar
            // 
            this.pnlBar.BackColor = System.Drawing.SystemColors.ControlDark;
            this.pnlBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pnlBar.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlBar.Location = new System.Drawing.Point(0, 0);
            this.pnlBar.Name = "pnlBar";
            this.pnlBar.Size = new System.Drawing.Size(88, 352);
            this.pnlBar.TabIndex = 0;
            this.pnlBar.Paint += new System.Windows.Forms.PaintEventHandler(this.pnlBar_Paint);
            // 
            // FooBar
            // 
            this.Controls.Add(this.pnlBar);
            this.Name = "FooBar";
            this.Size = new System.Drawing.Size(88, 352);
            this.Click += new System.EventHandler(this.fooBarButtonClickHandler);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Also wired to the bar's own Click; then no button equals the sender, so every button is
        /// toggled off while the selected button stays recorded.
        /// </summary>
        private void fooBarButtonClickHandler(object sender, System.EventArgs e)
        {
            foreach (FooBarButton f in buttons)
            {
                if (sender.Equals(f))
                {
                    selectedFooBarButton = f;
                    f.Toggle(true);
                }
                else
                {
                    f.Toggle(false);
                }
            }
            if (FooBarClick != null)
            {
                FooBarClick(sender, e);
            }
        }

       
        private void pnlBar_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
        }

	}
}

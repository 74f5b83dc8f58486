/*
 * Image-and-caption button built from a label laid over two thin panels that form a hover outline;
 * clicks on the label are re-raised as this control's Click. While the button is not selected,
 * entering the label shows the outline and leaving hides it. Toggle, called by the owning bar,
 * sets the selected flag, hides the outline and marks selection with a 3D border on the outer
 * panel. Text and BgImage read and write the label, so the caption and image appear inside it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

namespace CallaVio
{
    public class FooBarButton : System.Windows.Forms.UserControl
    {
        private System.ComponentModel.Container components = null;

        private System.Windows.Forms.Panel pnlLinked;
        private System.Windows.Forms.Label lbImage;
        private System.Windows.Forms.Panel pnlLightLine;
        private System.Windows.Forms.Panel pnlDotLine;
        /// <summary>
        /// Selected flag that the hover handlers check; it stays false until the owning bar toggles
        /// the button.
        /// </summary>
        protected bool m_isSelected;
        protected int m_Index;

        public FooBarButton()
        {
            InitializeComponent();
            // Starts with the hover outline hidden.
            this.unselectControl();
            this.lbImage.Text = string.Empty;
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

        #region Properties
  
        /// <summary>
        /// Setting this changes only the flag; the border changes only through Toggle.
        /// </summary>
        public bool Selected
        {
            get {
                return m_isSelected;
            }
            set {
                m_isSelected = value;
            }
        }

        /// <summary>
        /// Position in the owning bar, assigned by FooBar when the button is added.
        /// </summary>
        public int Index
        {
            get
            {
                return m_Index;
            }
            set
            {
                m_Index = value;
            }
        }

        public override string Text
        {
            get
            {
                return this.lbImage.Text; 
            }
            set
            {
                this.lbImage.Text = value;
            }
        }

        public Image BgImage
        {
            get
            {
                return this.lbImage.Image;
            }

            set
            {
                this.lbImage.Image = value;
            }
        }
        #endregion
        #region VisalEventHandlers
        private void InitializeComponent()
        {
            this.pnlLinked = new System.Windows.Forms.Panel();
            this.lbImage = new System.Windows.Forms.Label();
            this.pnlDotLine = new System.Windows.Forms.Panel();
            this.pnlLightLine = new System.Windows.Forms.Panel();
            this.pnlLinked.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlLinked
            // 
            this.pnlLinked.BackColor = System.Drawing.SystemColors.ControlDark;
            this.pnlLinked.Controls.Add(this.lbImage);
            this.pnlLinked.Controls.Add(this.pnlDotLine);
            this.pnlLinked.Controls.Add(this.pnlLightLine);
            this.pnlLinked.Location = new System.Drawing.Point(0, 0);
            this.pnlLinked.Name = "pnlLinked";
            this.pnlLinked.Size = new System.Drawing.Size(85, 72);
            this.pnlLinked.TabIndex = 1;
            // 
            // lbImage
            // 
            this.lbImage.BackColor = System.Drawing.SystemColors.ControlDark;
            this.lbImage.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.lbImage.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.lbImage.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
            this.lbImage.Location = new System.Drawing.Point(2, 2);
            this.lbImage.Name = "lbImage";
            this.lbImage.Size = new System.Drawing.Size(82, 68);
            this.lbImage.TabIndex = 0;
            this.lbImage.Text = "";
            this.lbImage.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            this.lbImage.Click += new System.EventHandler(this.btnSelectedMouseClick);
            this.lbImage.MouseEnter += new System.EventHandler(this.btnMouseEnter);
            this.lbImage.MouseLeave += new System.EventHandler(this.btnMouseLeave);
            // 
            // pnlDotLine
            // 
            this.pnlDotLine.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.pnlDotLine.Location = new System.Drawing.Point(4, 2);
            this.pnlDotLine.Name = "pnlDotLine";
            this.pnlDotLine.Size = new System.Drawing.Size(81, 69);
            this.pnlDotLine.TabIndex = 2;
            // 
            // pnlLightLine
            // 
            this.pnlLightLine.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.pnlLightLine.Location = new System.Drawing.Point(1, 1);
            this.pnlLightLine.Name = "pnlLightLine";
            this.pnlLightLine.Size = new System.Drawing.Size(80, 69);
            this.pnlLightLine.TabIndex = 1;
            // 
            // FooBarButton
            // 
            this.Controls.Add(this.pnlLinked);
            this.Name = "FooBarButton";
            this.Size = new System.Drawing.Size(85, 72);
            this.pnlLinked.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        //listen to click
        private void btnSelectedMouseClick(object sender, System.EventArgs e)
        {
            // Raising Click from this control makes it the sender, which the owning bar compares
            // with its buttons.
            this.Invalidate();
            base.OnClick(e);
        }

        //mouse on button
        private void btnMouseEnter(object sender, System.EventArgs e)
        {           
            // A selected button keeps the outline hidden and shows only its 3D border.
            if (!m_isSelected)
            {
                selectControl();
            }
        }

        //mouse off button
        private void btnMouseLeave(object sender, System.EventArgs e)
        {            
            if (!m_isSelected)
            {
                unselectControl();
            }
        }
        #endregion
        #region HelperMethods
        private void selectControl()
        {
            this.pnlLightLine.Visible = true;
            this.pnlDotLine.Visible = true;
        }

        private void unselectControl()
        {
            this.pnlLightLine.Visible = false;
            this.pnlDotLine.Visible = false;
        }
        #endregion
        public void Toggle(bool isSelected)
        {
            if (isSelected) 
            {
                m_isSelected = true;
                // Hides any hover outline left from the click, since the mouse-leave handler skips
                // selected buttons.
                this.unselectControl();
                this.pnlLinked.BorderStyle = BorderStyle.Fixed3D;
            }
            else {
                // After deselection the outline stays hidden until the mouse enters again.
                this.pnlLinked.BorderStyle = BorderStyle.None;
                m_isSelected = false;
            }
        }
    }
}

/*
 * Fixed-size dialog that shows one student's details and lesson work status as label text. The
 * constructor first builds the labels, then replaces their placeholder text from the two data
 * objects, sending dates through MobileTool.ConvertJavaDate and status codes through
 * MobileTool.GetVerbalStatus.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using pridelio.mobile;

namespace MobileStub
{
	public class formStudentDetail : Form
	{
		private System.ComponentModel.IContainer components;
		private Label lblName;
		private Label lblEmail;
		private Label lblActivationDate;
		private Label lblStatus;
		private Label lblReviewDate;
		private Label lblCompleteDate;
		private Label lblLastSynced;

		/// <summary>
		/// Either argument may be null: a null student keeps the name, email and activation
		/// placeholders, while a null work status shows the statusNew text and N/A for all three
		/// dates.
		/// </summary>
		public formStudentDetail(JSONStudent student, JSONStudentWorkStatus workstatus)
		{
			// Creates the labels, so it has to run before any Text assignment below.
			InitializeComponent();
			if (student != null) {
				lblName.Text = student.name;
				lblEmail.Text = student.contactEmail + " ( Student Id: " + student.id + " )";
				lblActivationDate.Text = "Class Activation Date: "
					+ MobileTool.ConvertJavaDate(student.classActivationDate).ToString();
			}
			if (workstatus != null) {
				lblStatus.Text = MobileTool.GetVerbalStatus(workstatus.status);
				// A date of 0 or less counts as unset and prints N/A instead of being converted.
				lblReviewDate.Text = "Reviewed on: "
					+ (workstatus.reviewDate > 0 ?
						MobileTool.ConvertJavaDate(workstatus.reviewDate).ToString() : "N/A");
				lblCompleteDate.Text = "Completed on: "
					+ (workstatus.completedDate > 0 ?
						MobileTool.ConvertJavaDate(workstatus.completedDate).ToString() : "N/A");
				lblLastSynced.Text = "Last Synced on: "
					+ (workstatus.lastSyncedDate > 0 ?
						MobileTool.ConvertJavaDate(workstatus.lastSyncedDate).ToString() : "N/A");
			} else {
				lblStatus.Text = MobileTool.GetVerbalStatus(JSONConstants.statusNew);
				lblReviewDate.Text = "Reviewed on: N/A";
				lblCompleteDate.Text = "Completed on: N/A";
				lblLastSynced.Text = "Last Synced on: N/A";
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.lblName = new System.Windows.Forms.Label();
			this.lblEmail = new System.Windows.Forms.Label();
			this.lblActivationDate = new System.Windows.Forms.Label();
			this.lblStatus = new System.Windows.Forms.Label();
			this.lblReviewDate = new System.Windows.Forms.Label();
			this.lblCompleteDate = new System.Windows.Forms.Label();
			this.lblLastSynced = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// lblName
			// 
			this.lblName.AutoSize = true;
			this.lblName.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F);
			this.lblName.Location = new System.Drawing.Point(47, 31);
			this.lblName.Name = "lblName";
			this.lblName.Size = new System.Drawing.Size(48, 18);
			this.lblName.TabIndex = 0;
			this.lblName.Text = "Name";
			// 
			// lblEmail
			// 
			this.lblEmail.AutoSize = true;
			this.lblEmail.Location = new System.Drawing.Point(47, 56);
			this.lblEmail.Name = "lblEmail";
			this.lblEmail.Size = new System.Drawing.Size(32, 13);
			this.lblEmail.TabIndex = 1;
			this.lblEmail.Text = "Email";
			// 
			// lblActivationDate
			// 
			this.lblActivationDate.AutoSize = true;
			this.lblActivationDate.Location = new System.Drawing.Point(47, 76);
			this.lblActivationDate.Name = "lblActivationDate";
			this.lblActivationDate.Size = new System.Drawing.Size(54, 13);
			this.lblActivationDate.TabIndex = 2;
			this.lblActivationDate.Text = "Activation";
			// 
			// lblStatus
			// 
			this.lblStatus.AutoSize = true;
			this.lblStatus.Location = new System.Drawing.Point(47, 118);
			this.lblStatus.Name = "lblStatus";
			this.lblStatus.Size = new System.Drawing.Size(37, 13);
			this.lblStatus.TabIndex = 3;
			this.lblStatus.Text = "Status";
			// 
			// lblReviewDate
			// 
			this.lblReviewDate.AutoSize = true;
			this.lblReviewDate.Location = new System.Drawing.Point(47, 142);
			this.lblReviewDate.Name = "lblReviewDate";
			this.lblReviewDate.Size = new System.Drawing.Size(67, 13);
			this.lblReviewDate.TabIndex = 4;
			this.lblReviewDate.Text = "Review Date";
			// 
			// lblCompleteDate
			// 
			this.lblCompleteDate.AutoSize = true;
			this.lblCompleteDate.Location = new System.Drawing.Point(47, 166);
			this.lblCompleteDate.Name = "lblCompleteDate";
			this.lblCompleteDate.Size = new System.Drawing.Size(83, 13);
			this.lblCompleteDate.TabIndex = 5;
			this.lblCompleteDate.Text = "Complete Date";
			// 
			// lblLastSynced
			// 
			this.lblLastSynced.AutoSize = true;
			this.lblLastSynced.Location = new System.Drawing.Point(47, 190);
			this.lblLastSynced.Name = "lblLastSynced";
			this.lblLastSynced.Size = new System.Drawing.Size(55, 13);
			this.lblLastSynced.TabIndex = 6;
			this.lblLastSynced.Text = "Last Sync";
			// 
			// formStudentDetail
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.BackColor = System.Drawing.Color.White;
			this.ClientSize = new System.Drawing.Size(356, 261);
			this.Controls.Add(this.lblLastSynced);
			this.Controls.Add(this.lblCompleteDate);
			this.Controls.Add(this.lblReviewDate);
			this.Controls.Add(this.lblStatus);
			this.Controls.Add(this.lblActivationDate);
			this.Controls.Add(this.lblEmail);
			this.Controls.Add(this.lblName);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "formStudentDetail";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Student Work Status";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}

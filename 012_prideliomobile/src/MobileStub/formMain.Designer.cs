namespace MobileStub
{
    partial class formMain
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.Windows.Forms.ListViewItem listViewItem1 = new System.Windows.Forms.ListViewItem("");
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formMain));
            this.statusBar = new System.Windows.Forms.StatusStrip();
            this.lblStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.pnlLeft = new System.Windows.Forms.Panel();
            this.btLogout = new System.Windows.Forms.Button();
            this.lblUser = new System.Windows.Forms.Label();
            this.pnlTeacher = new System.Windows.Forms.Panel();
            this.tabMain = new System.Windows.Forms.TabControl();
            this.tabClasses = new System.Windows.Forms.TabPage();
            this.btDownloadLesson = new System.Windows.Forms.Button();
            this.btDeleteLesson = new System.Windows.Forms.Button();
            this.btUploadWork = new System.Windows.Forms.Button();
            this.btDeleteClass = new System.Windows.Forms.Button();
            this.btUpdateClass = new System.Windows.Forms.Button();
            this.btCreateClass = new System.Windows.Forms.Button();
            this.lblLessons = new System.Windows.Forms.Label();
            this.lblClasses = new System.Windows.Forms.Label();
            this.lvLessons = new System.Windows.Forms.ListView();
            this.lvClass = new System.Windows.Forms.ListView();
            this.tabResults = new System.Windows.Forms.TabPage();
            this.btCompleteStudentWork = new System.Windows.Forms.Button();
            this.btStudentReviewDetails = new System.Windows.Forms.Button();
            this.btMarkReviewDone = new System.Windows.Forms.Button();
            this.btUploadStudentWork = new System.Windows.Forms.Button();
            this.btDownloadStudentWork = new System.Windows.Forms.Button();
            this.cbResultsLesson = new System.Windows.Forms.ComboBox();
            this.cbLessonsClass = new System.Windows.Forms.ComboBox();
            this.lblResultsLesson = new System.Windows.Forms.Label();
            this.lblResultsClass = new System.Windows.Forms.Label();
            this.lbResults = new System.Windows.Forms.ListView();
            this.colStudent = new System.Windows.Forms.ColumnHeader();
            this.colStudentStatus = new System.Windows.Forms.ColumnHeader();
            this.colReviewed = new System.Windows.Forms.ColumnHeader();
            this.colCompleted = new System.Windows.Forms.ColumnHeader();
            this.colSynced = new System.Windows.Forms.ColumnHeader();
            this.pnlTop = new System.Windows.Forms.Panel();
            this.pnlLogo = new System.Windows.Forms.Panel();
            this.menuStripMain = new System.Windows.Forms.MenuStrip();
            this.mainMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.menuChangePass = new System.Windows.Forms.ToolStripMenuItem();
            this.menuChangeLogin = new System.Windows.Forms.ToolStripMenuItem();
            this.menuProfileInfo = new System.Windows.Forms.ToolStripMenuItem();
            this.menuSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.menuLogout = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlStudent = new System.Windows.Forms.Panel();
            this.btAddClass = new System.Windows.Forms.Button();
            this.btMarkWorkComplete = new System.Windows.Forms.Button();
            this.btSubmitWork = new System.Windows.Forms.Button();
            this.btDownloadWork = new System.Windows.Forms.Button();
            this.lblClassLessons = new System.Windows.Forms.Label();
            this.lblDatesCaption = new System.Windows.Forms.Label();
            this.lblTeacherCaption = new System.Windows.Forms.Label();
            this.lblClassDates = new System.Windows.Forms.Label();
            this.lblClassTeacher = new System.Windows.Forms.Label();
            this.lblClassDescription = new System.Windows.Forms.Label();
            this.lblClassTitle = new System.Windows.Forms.Label();
            this.lblClassCaption = new System.Windows.Forms.Label();
            this.lvResults = new System.Windows.Forms.ListView();
            this.colLessonTitle = new System.Windows.Forms.ColumnHeader();
            this.colLessonStatus = new System.Windows.Forms.ColumnHeader();
            this.colLessonDate = new System.Windows.Forms.ColumnHeader();
            this.cbClasses = new System.Windows.Forms.ComboBox();
            this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
            this.pnlRight = new System.Windows.Forms.Panel();
            this.pnlConnectionError = new System.Windows.Forms.Panel();
            this.lblConnectionError = new System.Windows.Forms.Label();
            this.statusBar.SuspendLayout();
            this.pnlTeacher.SuspendLayout();
            this.tabMain.SuspendLayout();
            this.tabClasses.SuspendLayout();
            this.tabResults.SuspendLayout();
            this.pnlTop.SuspendLayout();
            this.menuStripMain.SuspendLayout();
            this.pnlStudent.SuspendLayout();
            this.pnlConnectionError.SuspendLayout();
            this.SuspendLayout();
            // 
            // statusBar
            // 
            this.statusBar.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.lblStatus});
            this.statusBar.Location = new System.Drawing.Point(0, 546);
            this.statusBar.Name = "statusBar";
            this.statusBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode;
            this.statusBar.Size = new System.Drawing.Size(878, 22);
            this.statusBar.TabIndex = 0;
            this.statusBar.Text = "statusBar";
            // 
            // lblStatus
            // 
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(863, 17);
            this.lblStatus.Spring = true;
            this.lblStatus.Text = "Ready";
            this.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // pnlLeft
            // 
            this.pnlLeft.BackColor = System.Drawing.Color.White;
            this.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlLeft.Location = new System.Drawing.Point(0, 46);
            this.pnlLeft.Name = "pnlLeft";
            this.pnlLeft.Size = new System.Drawing.Size(10, 500);
            this.pnlLeft.TabIndex = 1;
            // 
            // btLogout
            // 
            this.btLogout.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btLogout.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btLogout.ForeColor = System.Drawing.Color.Black;
            this.btLogout.Location = new System.Drawing.Point(216, 14);
            this.btLogout.Name = "btLogout";
            this.btLogout.Size = new System.Drawing.Size(58, 23);
            this.btLogout.TabIndex = 2;
            this.btLogout.Text = "Logout";
            this.btLogout.UseVisualStyleBackColor = true;
            this.btLogout.Visible = false;
            this.btLogout.Click += new System.EventHandler(this.btLogout_Click);
            // 
            // lblUser
            // 
            this.lblUser.AutoSize = true;
            this.lblUser.ForeColor = System.Drawing.Color.Black;
            this.lblUser.Location = new System.Drawing.Point(447, 14);
            this.lblUser.Name = "lblUser";
            this.lblUser.Size = new System.Drawing.Size(10, 13);
            this.lblUser.TabIndex = 1;
            this.lblUser.Text = "Aucune";
            this.lblUser.Visible = false;
            // 
            // pnlTeacher
            // 
            this.pnlTeacher.BackColor = System.Drawing.Color.White;
            this.pnlTeacher.Controls.Add(this.tabMain);
            this.pnlTeacher.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlTeacher.Location = new System.Drawing.Point(10, 46);
            this.pnlTeacher.Name = "pnlTeacher";
            this.pnlTeacher.Size = new System.Drawing.Size(858, 500);
            this.pnlTeacher.TabIndex = 2;
            this.pnlTeacher.Visible = false;
            // 
            // tabMain
            // 
            this.tabMain.Controls.Add(this.tabClasses);
            this.tabMain.Controls.Add(this.tabResults);
            this.tabMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabMain.Location = new System.Drawing.Point(0, 0);
            this.tabMain.Name = "tabMain";
            this.tabMain.SelectedIndex = 0;
            this.tabMain.Size = new System.Drawing.Size(858, 500);
            this.tabMain.TabIndex = 0;
            // 
            // tabClasses
            // 
            this.tabClasses.Controls.Add(this.btDownloadLesson);
            this.tabClasses.Controls.Add(this.btDeleteLesson);
            this.tabClasses.Controls.Add(this.btUploadWork);
            this.tabClasses.Controls.Add(this.btDeleteClass);
            this.tabClasses.Controls.Add(this.btUpdateClass);
            this.tabClasses.Controls.Add(this.btCreateClass);
            this.tabClasses.Controls.Add(this.lblLessons);
            this.tabClasses.Controls.Add(this.lblClasses);
            this.tabClasses.Controls.Add(this.lvLessons);
            this.tabClasses.Controls.Add(this.lvClass);
            this.tabClasses.Location = new System.Drawing.Point(4, 22);
            this.tabClasses.Name = "tabClasses";
            this.tabClasses.Padding = new System.Windows.Forms.Padding(3);
            this.tabClasses.Size = new System.Drawing.Size(850, 474);
            this.tabClasses.TabIndex = 2;
            this.tabClasses.Text = "Classes";
            this.tabClasses.UseVisualStyleBackColor = true;
            // 
            // btDownloadLesson
            // 
            this.btDownloadLesson.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btDownloadLesson.Location = new System.Drawing.Point(479, 42);
            this.btDownloadLesson.Name = "btDownloadLesson";
            this.btDownloadLesson.Size = new System.Drawing.Size(75, 23);
            this.btDownloadLesson.TabIndex = 13;
            this.btDownloadLesson.Text = "Download";
            this.btDownloadLesson.UseVisualStyleBackColor = true;
            // 
            // btDeleteLesson
            // 
            this.btDeleteLesson.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btDeleteLesson.Location = new System.Drawing.Point(398, 42);
            this.btDeleteLesson.Name = "btDeleteLesson";
            this.btDeleteLesson.Size = new System.Drawing.Size(75, 23);
            this.btDeleteLesson.TabIndex = 12;
            this.btDeleteLesson.Text = "Delete";
            this.btDeleteLesson.UseVisualStyleBackColor = true;
            this.btDeleteLesson.Click += new System.EventHandler(this.btDeleteLesson_Click);
            // 
            // btUploadWork
            // 
            this.btUploadWork.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btUploadWork.Location = new System.Drawing.Point(317, 42);
            this.btUploadWork.Name = "btUploadWork";
            this.btUploadWork.Size = new System.Drawing.Size(75, 23);
            this.btUploadWork.TabIndex = 10;
            this.btUploadWork.Text = "Add";
            this.btUploadWork.UseVisualStyleBackColor = true;
            this.btUploadWork.Click += new System.EventHandler(this.btUploadWork_Click);
            // 
            // btDeleteClass
            // 
            this.btDeleteClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btDeleteClass.Location = new System.Drawing.Point(171, 42);
            this.btDeleteClass.Name = "btDeleteClass";
            this.btDeleteClass.Size = new System.Drawing.Size(75, 23);
            this.btDeleteClass.TabIndex = 9;
            this.btDeleteClass.Text = "Delete";
            this.btDeleteClass.UseVisualStyleBackColor = true;
            this.btDeleteClass.Click += new System.EventHandler(this.btDeleteClass_Click);
            // 
            // btUpdateClass
            // 
            this.btUpdateClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btUpdateClass.Location = new System.Drawing.Point(90, 42);
            this.btUpdateClass.Name = "btUpdateClass";
            this.btUpdateClass.Size = new System.Drawing.Size(75, 23);
            this.btUpdateClass.TabIndex = 8;
            this.btUpdateClass.Text = "Edit";
            this.btUpdateClass.UseVisualStyleBackColor = true;
            this.btUpdateClass.Click += new System.EventHandler(this.btUpdateClass_Click);
            // 
            // btCreateClass
            // 
            this.btCreateClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btCreateClass.Location = new System.Drawing.Point(9, 42);
            this.btCreateClass.Name = "btCreateClass";
            this.btCreateClass.Size = new System.Drawing.Size(75, 23);
            this.btCreateClass.TabIndex = 7;
            this.btCreateClass.Text = "Add";
            this.btCreateClass.UseVisualStyleBackColor = true;
            this.btCreateClass.Click += new System.EventHandler(this.btCreateClass_Click);
            // 
            // lblLessons
            // 
            this.lblLessons.AutoSize = true;
            this.lblLessons.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblLessons.Location = new System.Drawing.Point(320, 18);
            this.lblLessons.Name = "lblLessons";
            this.lblLessons.Size = new System.Drawing.Size(137, 18);
            this.lblLessons.TabIndex = 3;
            this.lblLessons.Text = "Class lessons";
            // 
            // lblClasses
            // 
            this.lblClasses.AutoSize = true;
            this.lblClasses.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblClasses.Location = new System.Drawing.Point(12, 19);
            this.lblClasses.Name = "lblClasses";
            this.lblClasses.Size = new System.Drawing.Size(62, 18);
            this.lblClasses.TabIndex = 2;
            this.lblClasses.Text = "My classes";
            // 
            // lvLessons
            // 
            this.lvLessons.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lvLessons.FullRowSelect = true;
            this.lvLessons.HideSelection = false;
            this.lvLessons.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
            listViewItem1});
            this.lvLessons.LabelEdit = true;
            this.lvLessons.Location = new System.Drawing.Point(317, 81);
            this.lvLessons.MultiSelect = false;
            this.lvLessons.Name = "lvLessons";
            this.lvLessons.Size = new System.Drawing.Size(315, 287);
            this.lvLessons.TabIndex = 1;
            this.lvLessons.UseCompatibleStateImageBehavior = false;
            this.lvLessons.View = System.Windows.Forms.View.List;
            this.lvLessons.SelectedIndexChanged += new System.EventHandler(this.lessons_SelectedIndexChanged);
            // 
            // lvClass
            // 
            this.lvClass.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lvClass.FullRowSelect = true;
            this.lvClass.HideSelection = false;
            this.lvClass.Location = new System.Drawing.Point(12, 81);
            this.lvClass.MultiSelect = false;
            this.lvClass.Name = "lvClass";
            this.lvClass.Size = new System.Drawing.Size(280, 287);
            this.lvClass.TabIndex = 0;
            this.lvClass.UseCompatibleStateImageBehavior = false;
            this.lvClass.View = System.Windows.Forms.View.List;
            this.lvClass.SelectedIndexChanged += new System.EventHandler(this.lvClass_SelectedIndexChanged);
            // 
            // tabResults
            // 
            this.tabResults.Controls.Add(this.btCompleteStudentWork);
            this.tabResults.Controls.Add(this.btStudentReviewDetails);
            this.tabResults.Controls.Add(this.btMarkReviewDone);
            this.tabResults.Controls.Add(this.btUploadStudentWork);
            this.tabResults.Controls.Add(this.btDownloadStudentWork);
            this.tabResults.Controls.Add(this.cbResultsLesson);
            this.tabResults.Controls.Add(this.cbLessonsClass);
            this.tabResults.Controls.Add(this.lblResultsLesson);
            this.tabResults.Controls.Add(this.lblResultsClass);
            this.tabResults.Controls.Add(this.lbResults);
            this.tabResults.Location = new System.Drawing.Point(4, 22);
            this.tabResults.Name = "tabResults";
            this.tabResults.Padding = new System.Windows.Forms.Padding(3);
            this.tabResults.Size = new System.Drawing.Size(850, 474);
            this.tabResults.TabIndex = 0;
            this.tabResults.Text = "Results";
            this.tabResults.UseVisualStyleBackColor = true;
            this.tabResults.Click += new System.EventHandler(this.btViewAssessment_Click);
            // 
            // btCompleteStudentWork
            // 
            this.btCompleteStudentWork.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btCompleteStudentWork.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btCompleteStudentWork.Location = new System.Drawing.Point(382, 440);
            this.btCompleteStudentWork.Name = "btCompleteStudentWork";
            this.btCompleteStudentWork.Size = new System.Drawing.Size(116, 23);
            this.btCompleteStudentWork.TabIndex = 19;
            this.btCompleteStudentWork.Text = "Mark complete";
            this.btCompleteStudentWork.UseVisualStyleBackColor = true;
            this.btCompleteStudentWork.Click += new System.EventHandler(this.btCompleteStudentWork_Click);
            // 
            // btStudentReviewDetails
            // 
            this.btStudentReviewDetails.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btStudentReviewDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btStudentReviewDetails.Location = new System.Drawing.Point(15, 440);
            this.btStudentReviewDetails.Name = "btStudentReviewDetails";
            this.btStudentReviewDetails.Size = new System.Drawing.Size(117, 23);
            this.btStudentReviewDetails.TabIndex = 17;
            this.btStudentReviewDetails.Text = "Details";
            this.btStudentReviewDetails.UseVisualStyleBackColor = true;
            this.btStudentReviewDetails.Click += new System.EventHandler(this.btStudentReviewDetails_Click);
            // 
            // btMarkReviewDone
            // 
            this.btMarkReviewDone.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btMarkReviewDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btMarkReviewDone.Location = new System.Drawing.Point(504, 440);
            this.btMarkReviewDone.Name = "btMarkReviewDone";
            this.btMarkReviewDone.Size = new System.Drawing.Size(117, 23);
            this.btMarkReviewDone.TabIndex = 16;
            this.btMarkReviewDone.Text = "Review done";
            this.btMarkReviewDone.UseVisualStyleBackColor = true;
            this.btMarkReviewDone.Click += new System.EventHandler(this.btMarkReviewDone_Click);
            // 
            // btUploadStudentWork
            // 
            this.btUploadStudentWork.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btUploadStudentWork.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btUploadStudentWork.Location = new System.Drawing.Point(260, 440);
            this.btUploadStudentWork.Name = "btUploadStudentWork";
            this.btUploadStudentWork.Size = new System.Drawing.Size(116, 23);
            this.btUploadStudentWork.TabIndex = 15;
            this.btUploadStudentWork.Text = "Upload work";
            this.btUploadStudentWork.UseVisualStyleBackColor = true;
            this.btUploadStudentWork.Click += new System.EventHandler(this.btUploadStudentWork_Click);
            // 
            // btDownloadStudentWork
            // 
            this.btDownloadStudentWork.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btDownloadStudentWork.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btDownloadStudentWork.Location = new System.Drawing.Point(138, 440);
            this.btDownloadStudentWork.Name = "btDownloadStudentWork";
            this.btDownloadStudentWork.Size = new System.Drawing.Size(116, 23);
            this.btDownloadStudentWork.TabIndex = 14;
            this.btDownloadStudentWork.Text = "Download work";
            this.btDownloadStudentWork.UseVisualStyleBackColor = true;
            this.btDownloadStudentWork.Click += new System.EventHandler(this.btDownloadStudentWork_Click);
            // 
            // cbResultsLesson
            // 
            this.cbResultsLesson.BackColor = System.Drawing.Color.WhiteSmoke;
            this.cbResultsLesson.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbResultsLesson.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cbResultsLesson.FormattingEnabled = true;
            this.cbResultsLesson.Location = new System.Drawing.Point(396, 15);
            this.cbResultsLesson.Name = "cbResultsLesson";
            this.cbResultsLesson.Size = new System.Drawing.Size(186, 21);
            this.cbResultsLesson.TabIndex = 8;
            // 
            // cbLessonsClass
            // 
            this.cbLessonsClass.BackColor = System.Drawing.Color.WhiteSmoke;
            this.cbLessonsClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbLessonsClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cbLessonsClass.FormattingEnabled = true;
            this.cbLessonsClass.Location = new System.Drawing.Point(56, 15);
            this.cbLessonsClass.Name = "cbLessonsClass";
            this.cbLessonsClass.Size = new System.Drawing.Size(186, 21);
            this.cbLessonsClass.TabIndex = 7;
            // 
            // lblResultsLesson
            // 
            this.lblResultsLesson.AutoSize = true;
            this.lblResultsLesson.Location = new System.Drawing.Point(344, 18);
            this.lblResultsLesson.Name = "lblResultsLesson";
            this.lblResultsLesson.Size = new System.Drawing.Size(44, 13);
            this.lblResultsLesson.TabIndex = 5;
            this.lblResultsLesson.Text = "Lesson:";
            // 
            // lblResultsClass
            // 
            this.lblResultsClass.AutoSize = true;
            this.lblResultsClass.Location = new System.Drawing.Point(15, 18);
            this.lblResultsClass.Name = "lblResultsClass";
            this.lblResultsClass.Size = new System.Drawing.Size(35, 13);
            this.lblResultsClass.TabIndex = 4;
            this.lblResultsClass.Text = "Class:";
            // 
            // lbResults
            // 
            this.lbResults.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbResults.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lbResults.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colStudent,
            this.colStudentStatus,
            this.colReviewed,
            this.colCompleted,
            this.colSynced});
            this.lbResults.FullRowSelect = true;
            this.lbResults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lbResults.HideSelection = false;
            this.lbResults.Location = new System.Drawing.Point(9, 56);
            this.lbResults.Name = "lbResults";
            this.lbResults.Size = new System.Drawing.Size(835, 378);
            this.lbResults.TabIndex = 0;
            this.lbResults.UseCompatibleStateImageBehavior = false;
            this.lbResults.View = System.Windows.Forms.View.Details;
            // 
            // colStudent
            // 
            this.colStudent.Text = "Student";
            this.colStudent.Width = 200;
            // 
            // colStudentStatus
            // 
            this.colStudentStatus.Text = "Status";
            this.colStudentStatus.Width = 120;
            // 
            // colReviewed
            // 
            this.colReviewed.Text = "Reviewed";
            this.colReviewed.Width = 120;
            // 
            // colCompleted
            // 
            this.colCompleted.Text = "Completed";
            this.colCompleted.Width = 120;
            // 
            // colSynced
            // 
            this.colSynced.Text = "Last synced";
            this.colSynced.Width = 120;
            // 
            // pnlTop
            // 
            this.pnlTop.Controls.Add(this.btLogout);
            this.pnlTop.Controls.Add(this.pnlLogo);
            this.pnlTop.Controls.Add(this.lblUser);
            this.pnlTop.Controls.Add(this.menuStripMain);
            this.pnlTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlTop.Location = new System.Drawing.Point(0, 0);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Size = new System.Drawing.Size(878, 46);
            this.pnlTop.TabIndex = 3;
            // 
            // pnlLogo
            // 
            this.pnlLogo.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("pnlLogo.BackgroundImage")));
            this.pnlLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.pnlLogo.Location = new System.Drawing.Point(10, 14);
            this.pnlLogo.Name = "pnlLogo";
            this.pnlLogo.Size = new System.Drawing.Size(200, 22);
            this.pnlLogo.TabIndex = 18;
            // 
            // menuStripMain
            // 
            this.menuStripMain.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.menuStripMain.Dock = System.Windows.Forms.DockStyle.None;
            this.menuStripMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mainMenu});
            this.menuStripMain.Location = new System.Drawing.Point(673, 9);
            this.menuStripMain.Name = "menuStripMain";
            this.menuStripMain.Size = new System.Drawing.Size(185, 24);
            this.menuStripMain.TabIndex = 19;
            this.menuStripMain.Text = "menuStripMain";
            // 
            // mainMenu
            // 
            this.mainMenu.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.mainMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuChangePass,
            this.menuChangeLogin,
            this.menuProfileInfo,
            this.menuSeparator,
            this.menuLogout});
            this.mainMenu.Name = "mainMenu";
            this.mainMenu.Size = new System.Drawing.Size(85, 20);
            this.mainMenu.Text = "Options";
            this.mainMenu.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // menuChangePass
            // 
            this.menuChangePass.Name = "menuChangePass";
            this.menuChangePass.Size = new System.Drawing.Size(186, 22);
            this.menuChangePass.Text = "Change password";
            this.menuChangePass.Click += new System.EventHandler(this.menuChangePass_Click);
            // 
            // menuChangeLogin
            // 
            this.menuChangeLogin.Name = "menuChangeLogin";
            this.menuChangeLogin.Size = new System.Drawing.Size(186, 22);
            this.menuChangeLogin.Text = "Change login";
            this.menuChangeLogin.Click += new System.EventHandler(this.menuChangeLogin_Click);
            // 
            // menuProfileInfo
            // 
            this.menuProfileInfo.Name = "menuProfileInfo";
            this.menuProfileInfo.Size = new System.Drawing.Size(186, 22);
            this.menuProfileInfo.Text = "Profile";
            this.menuProfileInfo.Click += new System.EventHandler(this.menuProfileInfo_Click);
            // 
            // menuSeparator
            // 
            this.menuSeparator.Name = "menuSeparator";
            this.menuSeparator.Size = new System.Drawing.Size(183, 6);
            // 
            // menuLogout
            // 
            this.menuLogout.Name = "menuLogout";
            this.menuLogout.Size = new System.Drawing.Size(186, 22);
            this.menuLogout.Text = "Logout";
            this.menuLogout.Click += new System.EventHandler(this.menuLogout_Click);
            // 
            // pnlStudent
            // 
            this.pnlStudent.BackColor = System.Drawing.Color.White;
            this.pnlStudent.Controls.Add(this.btAddClass);
            this.pnlStudent.Controls.Add(this.btMarkWorkComplete);
            this.pnlStudent.Controls.Add(this.btSubmitWork);
            this.pnlStudent.Controls.Add(this.btDownloadWork);
            this.pnlStudent.Controls.Add(this.lblClassLessons);
            this.pnlStudent.Controls.Add(this.lblDatesCaption);
            this.pnlStudent.Controls.Add(this.lblTeacherCaption);
            this.pnlStudent.Controls.Add(this.lblClassDates);
            this.pnlStudent.Controls.Add(this.lblClassTeacher);
            this.pnlStudent.Controls.Add(this.lblClassDescription);
            this.pnlStudent.Controls.Add(this.lblClassTitle);
            this.pnlStudent.Controls.Add(this.lblClassCaption);
            this.pnlStudent.Controls.Add(this.lvResults);
            this.pnlStudent.Controls.Add(this.cbClasses);
            this.pnlStudent.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlStudent.Location = new System.Drawing.Point(10, 46);
            this.pnlStudent.Name = "pnlStudent";
            this.pnlStudent.Size = new System.Drawing.Size(858, 500);
            this.pnlStudent.TabIndex = 4;
            this.pnlStudent.Visible = false;
            // 
            // btAddClass
            // 
            this.btAddClass.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btAddClass.FlatAppearance.BorderSize = 0;
            this.btAddClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btAddClass.ForeColor = System.Drawing.Color.Blue;
            this.btAddClass.Location = new System.Drawing.Point(667, 90);
            this.btAddClass.Name = "btAddClass";
            this.btAddClass.Size = new System.Drawing.Size(181, 20);
            this.btAddClass.TabIndex = 19;
            this.btAddClass.Text = "Join a class";
            this.btAddClass.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btAddClass.UseVisualStyleBackColor = true;
            this.btAddClass.Click += new System.EventHandler(this.btAddClass_Click);
            // 
            // btMarkWorkComplete
            // 
            this.btMarkWorkComplete.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btMarkWorkComplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btMarkWorkComplete.Location = new System.Drawing.Point(256, 464);
            this.btMarkWorkComplete.Name = "btMarkWorkComplete";
            this.btMarkWorkComplete.Size = new System.Drawing.Size(110, 23);
            this.btMarkWorkComplete.TabIndex = 21;
            this.btMarkWorkComplete.Text = "Complete";
            this.btMarkWorkComplete.UseVisualStyleBackColor = true;
            this.btMarkWorkComplete.Click += new System.EventHandler(this.btMarkWorkComplete_Click);
            // 
            // btSubmitWork
            // 
            this.btSubmitWork.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btSubmitWork.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btSubmitWork.Location = new System.Drawing.Point(140, 464);
            this.btSubmitWork.Name = "btSubmitWork";
            this.btSubmitWork.Size = new System.Drawing.Size(110, 23);
            this.btSubmitWork.TabIndex = 19;
            this.btSubmitWork.Text = "Submit";
            this.btSubmitWork.UseVisualStyleBackColor = true;
            this.btSubmitWork.Click += new System.EventHandler(this.btSubmitWork_Click);
            // 
            // btDownloadWork
            // 
            this.btDownloadWork.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btDownloadWork.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btDownloadWork.Location = new System.Drawing.Point(24, 464);
            this.btDownloadWork.Name = "btDownloadWork";
            this.btDownloadWork.Size = new System.Drawing.Size(110, 23);
            this.btDownloadWork.TabIndex = 18;
            this.btDownloadWork.Text = "Download";
            this.btDownloadWork.UseVisualStyleBackColor = true;
            this.btDownloadWork.Click += new System.EventHandler(this.btDownloadWork_Click);
            // 
            // lblClassLessons
            // 
            this.lblClassLessons.AutoSize = true;
            this.lblClassLessons.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblClassLessons.Location = new System.Drawing.Point(10, 90);
            this.lblClassLessons.Name = "lblClassLessons";
            this.lblClassLessons.Size = new System.Drawing.Size(61, 17);
            this.lblClassLessons.TabIndex = 17;
            this.lblClassLessons.Text = "Lessons";
            // 
            // lblDatesCaption
            // 
            this.lblDatesCaption.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.lblDatesCaption.Location = new System.Drawing.Point(583, 69);
            this.lblDatesCaption.Name = "lblDatesCaption";
            this.lblDatesCaption.Size = new System.Drawing.Size(75, 13);
            this.lblDatesCaption.TabIndex = 16;
            this.lblDatesCaption.Text = "Dates:";
            this.lblDatesCaption.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // lblTeacherCaption
            // 
            this.lblTeacherCaption.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.lblTeacherCaption.Location = new System.Drawing.Point(583, 34);
            this.lblTeacherCaption.Name = "lblTeacherCaption";
            this.lblTeacherCaption.Size = new System.Drawing.Size(75, 13);
            this.lblTeacherCaption.TabIndex = 15;
            this.lblTeacherCaption.Text = "Teacher:";
            this.lblTeacherCaption.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // lblClassDates
            // 
            this.lblClassDates.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.lblClassDates.AutoSize = true;
            this.lblClassDates.Location = new System.Drawing.Point(664, 69);
            this.lblClassDates.Name = "lblClassDates";
            this.lblClassDates.Size = new System.Drawing.Size(10, 13);
            this.lblClassDates.TabIndex = 14;
            this.lblClassDates.Text = "Aucune";
            // 
            // lblClassTeacher
            // 
            this.lblClassTeacher.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.lblClassTeacher.AutoSize = true;
            this.lblClassTeacher.Location = new System.Drawing.Point(664, 34);
            this.lblClassTeacher.Name = "lblClassTeacher";
            this.lblClassTeacher.Size = new System.Drawing.Size(10, 13);
            this.lblClassTeacher.TabIndex = 13;
            this.lblClassTeacher.Text = "Aucune";
            // 
            // lblClassDescription
            // 
            this.lblClassDescription.Location = new System.Drawing.Point(11, 40);
            this.lblClassDescription.Name = "lblClassDescription";
            this.lblClassDescription.Size = new System.Drawing.Size(436, 34);
            this.lblClassDescription.TabIndex = 12;
            this.lblClassDescription.Text = "Aucune";
            // 
            // lblClassTitle
            // 
            this.lblClassTitle.AutoSize = true;
            this.lblClassTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblClassTitle.Location = new System.Drawing.Point(11, 13);
            this.lblClassTitle.Name = "lblClassTitle";
            this.lblClassTitle.Size = new System.Drawing.Size(14, 20);
            this.lblClassTitle.TabIndex = 11;
            this.lblClassTitle.Text = "Aucune";
            // 
            // lblClassCaption
            // 
            this.lblClassCaption.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.lblClassCaption.Location = new System.Drawing.Point(573, 9);
            this.lblClassCaption.Name = "lblClassCaption";
            this.lblClassCaption.Size = new System.Drawing.Size(85, 13);
            this.lblClassCaption.TabIndex = 10;
            this.lblClassCaption.Text = "Select class:";
            this.lblClassCaption.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.lblClassCaption.Click += new System.EventHandler(this.btViewResults_Click);
            // 
            // lvResults
            // 
            this.lvResults.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lvResults.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lvResults.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colLessonTitle,
            this.colLessonStatus,
            this.colLessonDate});
            this.lvResults.FullRowSelect = true;
            this.lvResults.HideSelection = false;
            this.lvResults.Location = new System.Drawing.Point(10, 116);
            this.lvResults.MultiSelect = false;
            this.lvResults.Name = "lvResults";
            this.lvResults.Size = new System.Drawing.Size(838, 342);
            this.lvResults.TabIndex = 9;
            this.lvResults.UseCompatibleStateImageBehavior = false;
            this.lvResults.View = System.Windows.Forms.View.Details;
            // 
            // colLessonTitle
            // 
            this.colLessonTitle.Text = "Lesson";
            this.colLessonTitle.Width = 300;
            // 
            // colLessonStatus
            // 
            this.colLessonStatus.Text = "Status";
            this.colLessonStatus.Width = 150;
            // 
            // colLessonDate
            // 
            this.colLessonDate.Text = "Date";
            this.colLessonDate.Width = 200;
            // 
            // cbClasses
            // 
            this.cbClasses.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cbClasses.BackColor = System.Drawing.Color.WhiteSmoke;
            this.cbClasses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbClasses.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cbClasses.FormattingEnabled = true;
            this.cbClasses.Location = new System.Drawing.Point(664, 6);
            this.cbClasses.Name = "cbClasses";
            this.cbClasses.Size = new System.Drawing.Size(186, 21);
            this.cbClasses.TabIndex = 8;
            // 
            // openFileDialog
            // 
            this.openFileDialog.Filter = "All files (*.*)|*.*";
            // 
            // pnlRight
            // 
            this.pnlRight.BackColor = System.Drawing.Color.White;
            this.pnlRight.Dock = System.Windows.Forms.DockStyle.Right;
            this.pnlRight.Location = new System.Drawing.Point(868, 46);
            this.pnlRight.Name = "pnlRight";
            this.pnlRight.Size = new System.Drawing.Size(10, 500);
            this.pnlRight.TabIndex = 5;
            // 
            // pnlConnectionError
            // 
            this.pnlConnectionError.Controls.Add(this.lblConnectionError);
            this.pnlConnectionError.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlConnectionError.Location = new System.Drawing.Point(10, 46);
            this.pnlConnectionError.Name = "pnlConnectionError";
            this.pnlConnectionError.Size = new System.Drawing.Size(858, 500);
            this.pnlConnectionError.TabIndex = 6;
            this.pnlConnectionError.Visible = false;
            // 
            // lblConnectionError
            // 
            this.lblConnectionError.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblConnectionError.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblConnectionError.Location = new System.Drawing.Point(126, 74);
            this.lblConnectionError.Name = "lblConnectionError";
            this.lblConnectionError.Size = new System.Drawing.Size(580, 82);
            this.lblConnectionError.TabIndex = 0;
            this.lblConnectionError.Text = "This profile type cannot be used with this application.";
            // 
            // formMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(878, 568);
            this.Controls.Add(this.pnlStudent);
            this.Controls.Add(this.pnlTeacher);
            this.Controls.Add(this.pnlConnectionError);
            this.Controls.Add(this.pnlLeft);
            this.Controls.Add(this.pnlRight);
            this.Controls.Add(this.pnlTop);
            this.Controls.Add(this.statusBar);
            this.MainMenuStrip = this.menuStripMain;
            this.Name = "formMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Mobile";
            this.statusBar.ResumeLayout(false);
            this.statusBar.PerformLayout();
            this.pnlTeacher.ResumeLayout(false);
            this.tabMain.ResumeLayout(false);
            this.tabClasses.ResumeLayout(false);
            this.tabClasses.PerformLayout();
            this.tabResults.ResumeLayout(false);
            this.tabResults.PerformLayout();
            this.pnlTop.ResumeLayout(false);
            this.pnlTop.PerformLayout();
            this.menuStripMain.ResumeLayout(false);
            this.menuStripMain.PerformLayout();
            this.pnlStudent.ResumeLayout(false);
            this.pnlStudent.PerformLayout();
            this.pnlConnectionError.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.StatusStrip statusBar;
        private System.Windows.Forms.Panel pnlLeft;
        private System.Windows.Forms.Panel pnlTeacher;
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.Panel pnlStudent;
        private System.Windows.Forms.Label lblUser;
        private System.Windows.Forms.Button btLogout;
        private System.Windows.Forms.TabControl tabMain;
        private System.Windows.Forms.TabPage tabClasses;
        private System.Windows.Forms.Label lblLessons;
        private System.Windows.Forms.Label lblClasses;
        private System.Windows.Forms.ListView lvLessons;
        private System.Windows.Forms.ListView lvClass;
        private System.Windows.Forms.Button btDeleteClass;
        private System.Windows.Forms.Button btUpdateClass;
        private System.Windows.Forms.Button btCreateClass;
        private System.Windows.Forms.Button btDeleteLesson;
        private System.Windows.Forms.Button btUploadWork;
        private System.Windows.Forms.Button btDownloadLesson;
        private System.Windows.Forms.OpenFileDialog openFileDialog;
        private System.Windows.Forms.ToolStripStatusLabel lblStatus;
        private System.Windows.Forms.TabPage tabResults;
        private System.Windows.Forms.Button btUploadStudentWork;
        private System.Windows.Forms.Button btDownloadStudentWork;
        private System.Windows.Forms.ComboBox cbResultsLesson;
        private System.Windows.Forms.ComboBox cbLessonsClass;
        private System.Windows.Forms.Label lblResultsLesson;
        private System.Windows.Forms.Label lblResultsClass;
        private System.Windows.Forms.ListView lbResults;
        private System.Windows.Forms.ColumnHeader colStudent;
        private System.Windows.Forms.ColumnHeader colStudentStatus;
        private System.Windows.Forms.ColumnHeader colReviewed;
        private System.Windows.Forms.ColumnHeader colCompleted;
        private System.Windows.Forms.Button btMarkReviewDone;
        private System.Windows.Forms.ColumnHeader colSynced;
        private System.Windows.Forms.Button btStudentReviewDetails;
        private System.Windows.Forms.Label lblClassCaption;
        private System.Windows.Forms.ListView lvResults;
        private System.Windows.Forms.ColumnHeader colLessonTitle;
        private System.Windows.Forms.ColumnHeader colLessonStatus;
        private System.Windows.Forms.ColumnHeader colLessonDate;
        private System.Windows.Forms.ComboBox cbClasses;
        private System.Windows.Forms.Label lblClassDescription;
        private System.Windows.Forms.Label lblClassTitle;
        private System.Windows.Forms.Label lblClassDates;
        private System.Windows.Forms.Label lblClassTeacher;
        private System.Windows.Forms.Label lblTeacherCaption;
        private System.Windows.Forms.Label lblDatesCaption;
        private System.Windows.Forms.Label lblClassLessons;
        private System.Windows.Forms.Button btSubmitWork;
        private System.Windows.Forms.Button btDownloadWork;
        private System.Windows.Forms.Button btCompleteStudentWork;
        private System.Windows.Forms.Panel pnlLogo;
        private System.Windows.Forms.Panel pnlRight;
        private System.Windows.Forms.Button btMarkWorkComplete;
        private System.Windows.Forms.Button btAddClass;
        private System.Windows.Forms.Panel pnlConnectionError;
        private System.Windows.Forms.Label lblConnectionError;
        private System.Windows.Forms.MenuStrip menuStripMain;
        private System.Windows.Forms.ToolStripMenuItem mainMenu;
        private System.Windows.Forms.ToolStripMenuItem menuChangePass;
        private System.Windows.Forms.ToolStripMenuItem menuChangeLogin;
        private System.Windows.Forms.ToolStripMenuItem menuProfileInfo;
        private System.Windows.Forms.ToolStripSeparator menuSeparator;
        private System.Windows.Forms.ToolStripMenuItem menuLogout;
    }
}

/*
 * Displays the user's favorites folder as a tree and lets the user add a bookmark for the current
 * page, create folders, and delete bookmarks or whole folders. On load, the folder tree is rebuilt
 * from disk: UpdateDirectory and UpdateFiles recurse through subfolders and their ".url" files.
 * Selecting a node makes AfterSelect store a path relative to the favorites folder in
 * selectedNodeFullPath and enable only the buttons that suit a folder or a bookmark. Each button
 * handler then joins that relative path to Module1.GetFavoritesFolder(), changes the file system,
 * and mirrors the change in the tree. The caller must set currentWebPageUrl before Add can
 * succeed.
 */
using System;
using System.IO;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TeacherBrowser
{
    /// <summary>
    /// Favorites form. Add favorite, remove favorite form.
    /// </summary>
    public class FavoriteForm : System.Windows.Forms.Form
    {
        #region Message text declarations
        //message box and window title
        public string errorMessageInvalidParameterCaption;
        /// <summary>
        /// The message strings are public so a caller can replace them after construction. Several
        /// handlers fall back to built-in English text when the content or caption string is empty.
        /// </summary>
        public string errorMessageInvalidParameterContent;
        public string errorMessageUnableToDeleteFile;
        public string errorMessageFolderExistsCaption;
        public string errorMessageFolderExistsContent;
        public string messageBoxDeleteFolderCaption;
        public string messageBoxDeleteFolderContent;
        public string createFolderTitle;
        public string createFolderLabelNameText;
        public string createFolderCreateButtonText;
        public string createFolderCancelButtonText;
        #endregion

        /// <summary>
        /// Written only by ReturnFolderName_EventHandler while the create-folder dialog is open,
        /// and read and reset to "" by buttonNewFolder_Click once the dialog closes.
        /// </summary>
        public string folderName;
        /// <summary>
        /// Path of the selected node relative to the favorites folder, with no ".url" extension: ""
        /// for the root node, for example "News" or "News\Site" below it, and null until a node is
        /// selected.
        /// </summary>
        private string selectedNodeFullPath;
        /// <summary>
        /// Holds the selected bookmark's text, or "" when a folder is selected.
        /// </summary>
        private string selectedNodeName;

        /// <summary>
        /// Left empty by default, so buttonAddFavorite_Click refuses to add anything until the
        /// owner assigns the page address.
        /// </summary>
        public string currentWebPageUrl="";

        public System.Windows.Forms.Button buttonDeleteFolder;
        
        private System.Windows.Forms.ImageList imageListFavoritesIcons;
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.TextBox textBoxBookMarkName;
        public System.Windows.Forms.Button buttonAddFavorite;
        public System.Windows.Forms.Button buttonRemoveFavorite;
        public System.Windows.Forms.Button buttonNewFolder;
        public System.Windows.Forms.GroupBox groupBoxAddFavorite;
        public System.Windows.Forms.GroupBox groupBoxRemoveFavorite;
        public System.Windows.Forms.Button buttonClose;
        public System.Windows.Forms.Label labelAddress;
        public System.Windows.Forms.Label labelFavoriteName;
        private System.Windows.Forms.TreeView treeViewFavorite;

        /// <summary>
        /// Constructor
        /// </summary>
        public FavoriteForm()
        {
            // Runs before the message strings are assigned, so the controls exist by the time the
            // strings are set.
            InitializeComponent();

            #region Message text definitions
            //message box and window title definitions
            errorMessageInvalidParameterCaption = "Invalid favorite parameters";
            errorMessageInvalidParameterContent = "Invalid favorite values. Check favorite name and address.";
            errorMessageUnableToDeleteFile = "Unable to delete selected file.";
            errorMessageFolderExistsCaption = "Create folder notification";
            errorMessageFolderExistsContent = "Directory already exists.";
            messageBoxDeleteFolderCaption = "Delete folder notification";
            messageBoxDeleteFolderContent = "Are you sure you want to delete selected folder and all its content?";
            createFolderTitle = "Create new folder";
            createFolderLabelNameText = "Folder name";
            createFolderCreateButtonText = "Create";
            createFolderCancelButtonText = "Cancel";
            #endregion
        }

        /// <summary>
        /// Creates and lays out the form's controls.
        /// </summary>
        public void InitializeComponent()
        {
            System.Resources.ResourceManager resources = null;

            this.components = new System.ComponentModel.Container();
            resources = new System.Resources.ResourceManager(this.GetType());
            this.treeViewFavorite = new System.Windows.Forms.TreeView();
            this.imageListFavoritesIcons = new System.Windows.Forms.ImageList(this.components);
            this.groupBoxAddFavorite = new System.Windows.Forms.GroupBox();
            this.buttonNewFolder = new System.Windows.Forms.Button();
            this.buttonAddFavorite = new System.Windows.Forms.Button();
            this.textBoxBookMarkName = new System.Windows.Forms.TextBox();
            this.labelFavoriteName = new System.Windows.Forms.Label();
            this.labelAddress = new System.Windows.Forms.Label();
            this.groupBoxRemoveFavorite = new System.Windows.Forms.GroupBox();
            this.buttonDeleteFolder = new System.Windows.Forms.Button();
            this.buttonRemoveFavorite = new System.Windows.Forms.Button();
            this.buttonClose = new System.Windows.Forms.Button();
            this.groupBoxAddFavorite.SuspendLayout();
            this.groupBoxRemoveFavorite.SuspendLayout();
            this.SuspendLayout();
            // 
            // treeViewFavorite
            // 
            this.treeViewFavorite.HideSelection = false;
            this.treeViewFavorite.HotTracking = true;
            this.treeViewFavorite.ImageList = this.imageListFavoritesIcons;
            this.treeViewFavorite.Location = new System.Drawing.Point(8, 104);
            this.treeViewFavorite.Name = "treeViewFavorite";
            this.treeViewFavorite.Size = new System.Drawing.Size(248, 200);
            this.treeViewFavorite.Sorted = true;
            this.treeViewFavorite.TabIndex = 0;
            this.treeViewFavorite.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewFavorite_AfterSelect);
            // 
            // imageListFavoritesIcons
            // 
            this.imageListFavoritesIcons.ImageSize = new System.Drawing.Size(16, 16);
            this.imageListFavoritesIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListFavoritesIcons.ImageStream")));
            this.imageListFavoritesIcons.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // groupBoxAddFavorite
            // 
            this.groupBoxAddFavorite.Controls.Add(this.buttonNewFolder);
            this.groupBoxAddFavorite.Controls.Add(this.buttonAddFavorite);
            this.groupBoxAddFavorite.Controls.Add(this.textBoxBookMarkName);
            this.groupBoxAddFavorite.Controls.Add(this.labelFavoriteName);
            this.groupBoxAddFavorite.Location = new System.Drawing.Point(8, 3);
            this.groupBoxAddFavorite.Name = "groupBoxAddFavorite";
            this.groupBoxAddFavorite.Size = new System.Drawing.Size(248, 93);
            this.groupBoxAddFavorite.TabIndex = 1;
            this.groupBoxAddFavorite.TabStop = false;
            this.groupBoxAddFavorite.Text = "Add favorite to selected folder";
            // 
            // buttonNewFolder
            // 
            this.buttonNewFolder.Location = new System.Drawing.Point(152, 64);
            this.buttonNewFolder.Name = "buttonNewFolder";
            this.buttonNewFolder.Size = new System.Drawing.Size(80, 23);
            this.buttonNewFolder.TabIndex = 5;
            this.buttonNewFolder.Text = "New folder...";
            this.buttonNewFolder.Click += new System.EventHandler(this.buttonNewFolder_Click);
            // 
            // buttonAddFavorite
            // 
            this.buttonAddFavorite.Location = new System.Drawing.Point(8, 64);
            this.buttonAddFavorite.Name = "buttonAddFavorite";
            this.buttonAddFavorite.TabIndex = 4;
            this.buttonAddFavorite.Text = "Add";
            this.buttonAddFavorite.Click += new System.EventHandler(this.buttonAddFavorite_Click);
            // 
            // textBoxBookMarkName
            // 
            this.textBoxBookMarkName.Location = new System.Drawing.Point(8, 40);
            this.textBoxBookMarkName.Name = "textBoxBookMarkName";
            this.textBoxBookMarkName.Size = new System.Drawing.Size(232, 20);
            this.textBoxBookMarkName.TabIndex = 1;
            this.textBoxBookMarkName.Text = "";
            // 
            // labelFavoriteName
            // 
            this.labelFavoriteName.Location = new System.Drawing.Point(8, 21);
            this.labelFavoriteName.Name = "labelFavoriteName";
            this.labelFavoriteName.Size = new System.Drawing.Size(232, 14);
            this.labelFavoriteName.TabIndex = 0;
            this.labelFavoriteName.Text = "Favorite name";
            // 
            // labelAddress
            // 
            this.labelAddress.Location = new System.Drawing.Point(120, 208);
            this.labelAddress.Name = "labelAddress";
            this.labelAddress.Size = new System.Drawing.Size(112, 23);
            this.labelAddress.TabIndex = 2;
            this.labelAddress.Text = "Address of the site";
            this.labelAddress.Visible = false;
            // 
            // groupBoxRemoveFavorite
            // 
            this.groupBoxRemoveFavorite.Controls.Add(this.buttonDeleteFolder);
            this.groupBoxRemoveFavorite.Controls.Add(this.buttonRemoveFavorite);
            this.groupBoxRemoveFavorite.Location = new System.Drawing.Point(8, 312);
            this.groupBoxRemoveFavorite.Name = "groupBoxRemoveFavorite";
            this.groupBoxRemoveFavorite.Size = new System.Drawing.Size(248, 48);
            this.groupBoxRemoveFavorite.TabIndex = 2;
            this.groupBoxRemoveFavorite.TabStop = false;
            this.groupBoxRemoveFavorite.Text = "Remove selected favorite";
            // 
            // buttonDeleteFolder
            // 
            this.buttonDeleteFolder.Location = new System.Drawing.Point(144, 17);
            this.buttonDeleteFolder.Name = "buttonDeleteFolder";
            this.buttonDeleteFolder.Size = new System.Drawing.Size(96, 24);
            this.buttonDeleteFolder.TabIndex = 1;
            this.buttonDeleteFolder.Text = "Remove Folder";
            this.buttonDeleteFolder.Click += new System.EventHandler(this.buttonDeleteFolder_Click);
            // 
            // buttonRemoveFavorite
            // 
            this.buttonRemoveFavorite.Location = new System.Drawing.Point(8, 17);
            this.buttonRemoveFavorite.Name = "buttonRemoveFavorite";
            this.buttonRemoveFavorite.TabIndex = 0;
            this.buttonRemoveFavorite.Text = "Remove";
            this.buttonRemoveFavorite.Click += new System.EventHandler(this.buttonRemoveFavorite_Click);
            // 
            // buttonClose
            // 
            this.buttonClose.Location = new System.Drawing.Point(16, 376);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(72, 23);
            this.buttonClose.TabIndex = 3;
            this.buttonClose.Text = "Close";
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // FavoriteForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(264, 406);
            this.Controls.Add(this.buttonClose);
            this.Controls.Add(this.groupBoxRemoveFavorite);
            this.Controls.Add(this.groupBoxAddFavorite);
            this.Controls.Add(this.treeViewFavorite);
            this.Controls.Add(this.labelAddress);
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(272, 440);
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(272, 440);
            this.Name = "FavoriteForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Favorites";
            this.Load += new System.EventHandler(this.FavoriteForm_Load);
            this.groupBoxAddFavorite.ResumeLayout(false);
            this.groupBoxRemoveFavorite.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Update directory
        /// </summary>
        /// <param name="directory">directory path</param>
        /// <param name="node">parent level</param>
        private void UpdateDirectory(string directory, TreeNode node)
        {
            // Adds one folder node per subdirectory of directory, placing it under node, or at the
            // tree's top level when node is null. Each new node is filled depth-first: its
            // subfolders first, then its bookmark files.
            int i;
            string[] refString = null;
            TreeNode curNode = null;
            TreeNode curNode1 = null;
            TreeNode curRoot = null;
            curNode1 = null;
    
            // Lists only the immediate subdirectories; deeper levels are reached through the
            // recursive call below.
            refString = Directory.GetDirectories(directory, "*");

            if(refString.Length > 0)
            {
                for(i = 0; i < refString.Length; i++)
                {
                    curNode = null;

                    if(node==null)
                    {
                        curRoot = createFolderTreeNode(refString[i].ToString());
                        curRoot.ImageIndex = 0;
                        curNode = curRoot;
                        treeViewFavorite.Nodes.Add(curRoot);
                    }
                    else
                    {
                        curNode1 = createFolderTreeNode(refString[i].ToString());
                        curNode1.ImageIndex = 0;
                        curNode = curNode1;
                        node.Nodes.Add(curNode1);
                    }
                    // Image 0 is the folder icon and image 1 the bookmark icon throughout this
                    // form.
                    curNode.ImageIndex = 0;
                
                    // The recursion ends at a directory with no subdirectories, because the loop
                    // body then never runs.
                    UpdateDirectory(refString[i].ToString(), curNode);

                    // Bookmarks are added after the subfolder nodes, but the tree is sorted, so
                    // the final display order is alphabetical, not insertion order.
                    UpdateFiles(refString[i].ToString(), curNode);
                }
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        /// Update files
        /// </summary>
        /// <param name="directory">directory path</param>
        /// <param name="node">parent level</param>
        private void UpdateFiles(string directory, TreeNode node)
        {
            // Adds a bookmark node for every "*.url" file directly inside directory, under node,
            // or at the top level when node is null. Each node's Tag carries the URL read from the
            // file.
            int i;
            string[] refString = null;
            TreeNode curNode, curNode1;
            TreeNode curite = null;
            curNode1 = null;
            curNode = null;    

            refString = Directory.GetFiles(directory, "*.url");

            if(refString.Length > 0)
            {
                for(i = 0; i < refString.Length; i++)
                {
                    curite = null;

                    if(node!=null)
                    {
                        curNode1 = createBookMarkTreeNode(refString[i].ToString());
                        curNode1.ImageIndex = 1;
                        curite = curNode1;
                        node.Nodes.Add(curNode1);
                    }
                    else
                    {
                        curNode = createBookMarkTreeNode(refString[i].ToString());
                        curite = curNode;
                        curNode.ImageIndex = 1;
                        treeViewFavorite.Nodes.Add(curNode);
                    }
                    curite.ImageIndex = 1;
                }
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        /// Create bookmark in folder
        /// </summary>
        /// <param name="aName">bookmark name</param>
        /// <returns>new created node</returns>
        private TreeNode createBookMarkTreeNode(string aName)
        {
            // Builds a node whose Text is the file name between the last directory separator and
            // the last dot, and whose Tag is the URL from GetUrl.
            TreeNode result = null;
            int i;
            string fileName = null;

            result = new TreeNode();
            i = aName.LastIndexOf(Path.DirectorySeparatorChar)+1;            
            // Example: for "C:\Fav\News\Site.url", i points just past the last '\', and the length
            // runs up to ".url", giving "Site"; a name like "a.b.url" gives "a.b".
            int substringLenght = aName.LastIndexOf(".") - i;
            fileName = aName.Substring(i, substringLenght);
            result.Text = fileName;
            // Tag may end up null when the file has no "URL=" line; AfterSelect would then treat
            // the node as a folder.
            result.Tag = GetUrl(aName);
            GC.KeepAlive(this);
            return result;
        }

        /// <summary>
        /// Get url of bookmark
        /// </summary>
        /// <param name="aPath">bookmark path</param>
        /// <returns>url</returns>
        private string GetUrl(string aPath)
        {
            // Scans the file line by line and returns the text after the first line that begins
            // exactly with "URL=". It returns null when no such line exists or when opening or
            // reading fails.
            StreamReader myReader = null;
            FileStream aFileRead = null;
            string line = null;
            string infoURI = null;
            Exception curException = null;
            aFileRead = null;
            myReader = null;
            line = null;
            infoURI = null;
            infoURI = null;

            try
            {
                // FileMode.Open throws if the file does not exist; that case is handled by the
                // catch block below.
                aFileRead = new FileStream(aPath, FileMode.Open);
                myReader = new StreamReader(aFileRead);
                do
                {
                    line = myReader.ReadLine();
                    if (line != null && line.IndexOf("URL=") == 0)
                    {
                        infoURI = line.Substring(line.IndexOf("URL=") + 4);
                        
                        if (aFileRead != null)
                            aFileRead.Close();

                        if (myReader != null)
                            myReader.Close();

                        // Returns from inside the loop, so only the first matching line counts.
                        return infoURI;
                    }
                }
                while (line != null);

                if (aFileRead != null)
                    aFileRead.Close();

                if (myReader != null)
                    myReader.Close();
            }
            catch (Exception er)
            {
                // Reports the exception to the user; infoURI keeps whatever it held, normally
                // null, and that value is returned.
                curException = er;
                MessageBox.Show(curException.ToString(), "System exception");

                if (aFileRead != null)
                    aFileRead.Close();

                if (myReader != null)
                    myReader.Close();

                MessageBox.Show(curException.ToString(), "System exception");
            }
            GC.KeepAlive(this);
            return infoURI;
        }

        /// <summary>
        /// Create bookmark file
        /// </summary>
        /// <param name="aBookMarkName">bookmark name</param>
        /// <param name="BookMarkPath">path of bookmark</param>
        /// <param name="BookMarkUrl">url of bookmark</param>
        /// <returns>0-for successfull, -1 - for unsuccessfull</returns>
        private int CreateBookMarkFile(string aBookMarkName, string BookMarkPath, string BookMarkUrl)
        {
            // Writes an internet-shortcut file named aBookMarkName.url into the favorites
            // subfolder BookMarkPath. It returns 0 on success and -1 after reporting an exception.
            StreamWriter aFileWrite = null;
            string[] paths;
            string path = null;
            int result;
            Exception curException = null;
            
            result = -1;
            aFileWrite = null;
            path = null;

            try
            {
                // The base folder comes from Module1, the same source the tree was built from, so
                // the written path matches the tree.
                path = Module1.GetFavoritesFolder();
                
                paths = new string[6];               
                paths[0] = path;
                paths[1] = "\\";
                paths[2] = BookMarkPath;
                paths[3] = "\\";
                paths[4] = aBookMarkName;
                paths[5] = ".url";
                
                // Example: favorites "C:\Fav", BookMarkPath "News", name "Site" gives
                // "C:\Fav\News\Site.url".
                path = String.Concat(paths);

                //opening bookmark file
                aFileWrite = new StreamWriter(path, true);
                // The StreamWriter above was opened with append set to true, so an existing file
                // of the same name gets these two lines added to its end.
                aFileWrite.WriteLine("[InternetShortcut]");
                aFileWrite.WriteLine("URL=" + BookMarkUrl);

                if (aFileWrite != null)
                    aFileWrite.Close();
                
                // Reached only if both lines were written and the file was closed without an
                // exception.
                result = 0;
            }
            catch (Exception er)
            {
                curException = er;
                //in case of exception
                if (aFileWrite != null)
                    aFileWrite.Close();

                MessageBox.Show(curException.ToString(), "System exception");
                result = -1;
            }
            GC.KeepAlive(this);
            return result;
        }

        /// <summary>
        /// Create folder node
        /// </summary>
        /// <param name="aName">folder name</param>
        /// <returns>new created node</returns>
        private TreeNode createFolderTreeNode(string aName)
        {
            // Builds a folder node labelled with the last path segment: "C:\Fav\News" becomes
            // "News". The node's Tag is left null, which is how AfterSelect tells folders from
            // bookmarks.
            TreeNode aTreeNode = null;

            aTreeNode = new TreeNode();
            
            aTreeNode.Text = aName.Substring(aName.LastIndexOf(Path.DirectorySeparatorChar)+1);

            GC.KeepAlive(this);
            return aTreeNode;
        }

        /// <summary>
        /// Remove illegal folder name characters
        /// </summary>
        /// <param name="aFileName">folder name</param>
        /// <returns>new folder name</returns>
        private string RemoveIllegalFileNameChars(string aFileName)
        {
            //set the enumerator to the start of the collection
            IEnumerator iEnum = null;
            // Every character found in Path.GetInvalidFileNameChars() is removed wherever it occurs
            // in the name, so a name made only of such characters becomes "".
            iEnum = Path.GetInvalidFileNameChars().GetEnumerator();

            while (iEnum.MoveNext())
            {
                // Replace is given the character as a one-character string, so every occurrence is
                // removed, not only the first.
                aFileName = aFileName.Replace(iEnum.Current.ToString(), "");
            }
            GC.KeepAlive(this);
            return aFileName;
        }

        /// <summary>
        /// Add favorite button click
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">event args</param>
        private void buttonAddFavorite_Click(object sender, System.EventArgs e)
        {
            // Requires both a non-empty name and a page address. It writes the .url file into the
            // selected folder, and on success adds a matching node under the selected node and
            // closes the form.
            TreeNode aTreeNode = null;

            // Create new Favorite in tree.
            if (textBoxBookMarkName.Text.Length > 0 && currentWebPageUrl.Length > 0)
            {
                // The cleaned name is written back to the text box, so the file name and the new
                // node's text both use the cleaned value.
                textBoxBookMarkName.Text = RemoveIllegalFileNameChars(textBoxBookMarkName.Text);

                // selectedNodeFullPath is the folder chosen in AfterSelect; Add is enabled only
                // while a folder node is selected.
                if (CreateBookMarkFile(textBoxBookMarkName.Text, selectedNodeFullPath, currentWebPageUrl) != -1)
                {
                    aTreeNode = new TreeNode();
                    aTreeNode.Text = textBoxBookMarkName.Text;
                    aTreeNode.Tag = currentWebPageUrl;
                    aTreeNode.ImageIndex = 1;
                    // This must target the same node whose path was passed to CreateBookMarkFile,
                    // so the tree and the disk stay in step.
                    treeViewFavorite.SelectedNode.Nodes.Add(aTreeNode);
                    Close();
                }
                else
                {
                    if (errorMessageInvalidParameterContent.Length > 0 && errorMessageInvalidParameterCaption.Length > 0)
                        MessageBox.Show(errorMessageInvalidParameterContent, errorMessageInvalidParameterCaption);
                    else
                        MessageBox.Show("Invalid favorite values. Check favorite name and address.", "Invalid favorite parameters");
                }
            }
            else
            {
                if (errorMessageInvalidParameterContent.Length > 0 && errorMessageInvalidParameterCaption.Length > 0)
                    MessageBox.Show(errorMessageInvalidParameterContent, errorMessageInvalidParameterCaption);
                else
                    MessageBox.Show("Invalid favorite values. Check favorite name and address.", "Invalid favorite parameters");
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        /// After treeview folder selection
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">event args</param>
        private void treeViewFavorite_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
        {
            // A non-null Tag marks a bookmark node and a null Tag a folder node. Each branch
            // enables the matching buttons and turns the node's FullPath into a path relative to
            // the favorites folder.
            bool tmpIsDefault=true;

            if (treeViewFavorite.SelectedNode.Tag != null)
            {
                this.buttonAddFavorite.Enabled = false;
                this.buttonDeleteFolder.Enabled = false;
                this.buttonNewFolder.Enabled = false;
                this.buttonRemoveFavorite.Enabled = true;                
                // FullPath starts with the root node's text, which is the last segment of the
                // favorites folder. Example: favorites "C:\Fav", selected "Fav\News\Site".
                selectedNodeFullPath = treeViewFavorite.SelectedNode.FullPath.ToString();
                                
                // Selecting the root node gives just "Fav", which the favorites folder ends with,
                // so the path becomes "". Otherwise the root segment and its separator are cut
                // off, so "Fav\News\Site" becomes "News\Site".
                if (Module1.GetFavoritesFolder().EndsWith(selectedNodeFullPath) == tmpIsDefault)
                    selectedNodeFullPath = "";
                else if (!selectedNodeFullPath.StartsWith(Module1.GetFavoritesFolder()))
                    selectedNodeFullPath = selectedNodeFullPath.Remove(0, selectedNodeFullPath.IndexOf("\\") + 1);

                selectedNodeName = treeViewFavorite.SelectedNode.Text.ToString();
                treeViewFavorite.SelectedNode.SelectedImageIndex = 1;
            }
            else
            {
                this.buttonAddFavorite.Enabled = true;
                this.buttonNewFolder.Enabled = true;
                this.buttonDeleteFolder.Enabled = true;
                this.buttonRemoveFavorite.Enabled = false;
                selectedNodeName = "";
                // The same trimming as in the bookmark branch: the root gives "", and "Fav\News"
                // gives "News".
                selectedNodeFullPath=treeViewFavorite.SelectedNode.FullPath.ToString();

                if (Module1.GetFavoritesFolder().EndsWith(selectedNodeFullPath) == tmpIsDefault)
                    selectedNodeFullPath = "";
                else if (!selectedNodeFullPath.StartsWith(Module1.GetFavoritesFolder()))
                    selectedNodeFullPath = selectedNodeFullPath.Remove(0, selectedNodeFullPath.IndexOf("\\") + 1);
                
                // Folders show the folder image when selected; bookmarks use image 1.
                treeViewFavorite.SelectedNode.SelectedImageIndex = 0;
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        /// Remove favorite button
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">event args</param>
        private void buttonRemoveFavorite_Click(object sender, System.EventArgs e)
        {
            // Deletes the selected bookmark's file and removes its node. The node is removed only
            // if the file existed, and a failed delete leaves both the file and the node in place.
            string path = null;
            try
            {
                // Example: selectedNodeFullPath "News\Site" becomes "C:\Fav\News\Site.url".
                path = selectedNodeFullPath + ".url";
                path=Module1.GetFavoritesFolder() + "\\" + path;

                if (File.Exists(path)==true)
                {
                    File.Delete(path);
                    treeViewFavorite.SelectedNode.Remove();
                }
            }
            catch (Exception)
            {
                // Falls back to built-in text when the message string was set to empty.
                if (errorMessageUnableToDeleteFile.Length > 0)
                    MessageBox.Show(errorMessageUnableToDeleteFile, "System exception");
                else
                    MessageBox.Show("Unable to delete selected file.", "System exception");
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        /// Close button
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">event args</param>
        private void buttonClose_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// On form load events handler
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">event args</param>
        private void FavoriteForm_Load(object sender, System.EventArgs e)
        {
            // Rebuilds the whole tree from disk each time the form loads, and clears any selection
            // state from an earlier showing.
            TreeNode curRoot = null;
            folderName = "";
            selectedNodeFullPath = null;
            selectedNodeName = null;
            treeViewFavorite.Nodes.Clear();
            // The root node is created from the favorites folder path itself, so its text is that
            // folder's last segment; AfterSelect relies on this when it trims FullPath.
            curRoot = createFolderTreeNode(Module1.GetFavoritesFolder());
            treeViewFavorite.Nodes.Add(curRoot);
            UpdateDirectory(Module1.GetFavoritesFolder(), curRoot);
            UpdateFiles(Module1.GetFavoritesFolder(), curRoot);
            // Only the root is expanded, so its direct folders and bookmarks are visible at start.
            treeViewFavorite.Nodes[0].Expand();
            GC.KeepAlive(this);
        }

        /// <summary>
        /// Create new folder
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">event args</param>
        private void buttonNewFolder_Click(object sender, System.EventArgs e)
        {
            // Asks for a folder name in a modal dialog, cleans it, and creates the folder under
            // the selected folder unless a folder with that name already exists. The new node is
            // added and selected.
            bool tmpIsDefault=true;

            string path = null;
            FormCreateFolder aFormCreateFolder = null;
            path = null;
            TreeNode newChild = null;
            Exception curException = null;

            try
            {
                aFormCreateFolder = new FormCreateFolder(createFolderTitle);
                aFormCreateFolder.labelFolderName.Text = createFolderLabelNameText;
                aFormCreateFolder.buttonCreateFolder.Text = createFolderCreateButtonText;
                aFormCreateFolder.buttonCancel.Text = createFolderCancelButtonText;
                // The dialog reports the entered name through this event, which stores it in
                // folderName. If the event never fires, folderName stays "" and nothing is
                // created.
                aFormCreateFolder.eReturnFolderName_Event += new FormCreateFolder.delegateReturnFolderName_Event(ReturnFolderName_EventHandler); 
                // ShowDialog blocks until the dialog closes, so folderName is read only after the
                // user has finished with it.
                aFormCreateFolder.ShowDialog();

                if (folderName.Length > 0)
                {
                    folderName = RemoveIllegalFileNameChars(folderName);

                    path = Module1.GetFavoritesFolder() + "\\" + selectedNodeFullPath;
                
                    // For the root, selectedNodeFullPath is "", so the path already ends in "\"
                    // and the name is appended directly. Example: "C:\Fav\" plus "Work" gives
                    // "C:\Fav\Work", while "News" gives "C:\Fav\News\Work".
                    if (path.EndsWith("\\") == tmpIsDefault)
                        path += folderName;
                    else
                        path = path + "\\" + folderName;

                    if (Directory.Exists(path) == tmpIsDefault)
                    {
                        MessageBox.Show(errorMessageFolderExistsContent, errorMessageFolderExistsCaption);
                    }
                    else
                    {
                        newChild = new TreeNode(folderName);
                        treeViewFavorite.SelectedNode.Nodes.Add(newChild);
                        // Selecting the new node raises AfterSelect, which points
                        // selectedNodeFullPath at the new folder before it is created on disk.
                        treeViewFavorite.SelectedNode = newChild;
                        Directory.CreateDirectory(path);
                    }
                    //folder name reset
                    folderName = "";
                }

                // Removing a new delegate instance works because delegates compare equal by target
                // and method. This step runs only when no exception occurred above.
                aFormCreateFolder.eReturnFolderName_Event -= new FormCreateFolder.delegateReturnFolderName_Event(ReturnFolderName_EventHandler); 
            }
            catch (Exception er)
            {
                curException = er;
                MessageBox.Show(curException.ToString(), "System exception");
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        /// Receives the name from the create-folder dialog's event; it is the only writer of
        /// folderName besides the resets.
        /// </summary>
        public void ReturnFolderName_EventHandler(string aFolderName)
        {
            folderName = aFolderName;
        }

        /// <summary>
        /// Delete folder button
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">event args</param>
        private void buttonDeleteFolder_Click(object sender, System.EventArgs e)
        {
            // Deletes the selected folder, with everything under it, after a Yes/No confirmation.
            // The node is removed only if the directory existed and the delete succeeded.
            string path = null;

            try
            {
                DialogResult caption=DialogResult.None;
                //ask confirmation
                caption=MessageBox.Show(messageBoxDeleteFolderContent, messageBoxDeleteFolderCaption, MessageBoxButtons.YesNo);

                if (caption == DialogResult.Yes)
                {
                    // For the root node selectedNodeFullPath is "", so this path is the favorites
                    // folder itself.
                    path = Module1.GetFavoritesFolder() + "\\" + selectedNodeFullPath;

                    if (Directory.Exists(path) == true)
                    {
                        // true makes the delete recursive, covering subfolders and .url files.
                        Directory.Delete(path, true);
                        treeViewFavorite.SelectedNode.Remove();
                    }
                }
            }
            catch (Exception)
            {
                // Unlike the other handlers, this one has no fallback when the message string is
                // empty.
                MessageBox.Show(errorMessageUnableToDeleteFile, "System exception");
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        ///Dispose class and reserved resources
        /// </summary>
        protected override void Dispose(
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool 
            disposing)
        {
            // With disposing true, the container of components is released first. The finally
            // block makes sure the base form is disposed even if that throws.
            if (disposing)
            {
                try
                {
                    DisposeComponents();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                base.Dispose(false);
            }
        }

        /// <summary>
        /// Disposes the components container, which owns the image list created in
        /// InitializeComponent.
        /// </summary>
        private void DisposeComponents()
        {
            if (components != null)
                components.Dispose();

            GC.KeepAlive(this);
        }
    }
}

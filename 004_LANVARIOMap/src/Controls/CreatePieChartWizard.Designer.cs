namespace LANVARIO.Map.Controls
{
    partial class CreatePieChartWizard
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CreatePieChartWizard));
            this.lblDataset = new System.Windows.Forms.Label();
            this.cmbDataset = new System.Windows.Forms.ComboBox();
            this.grpColumns = new System.Windows.Forms.GroupBox();
            this.btnDown = new System.Windows.Forms.Button();
            this.btnUp = new System.Windows.Forms.Button();
            this.btnRightOne = new System.Windows.Forms.Button();
            this.btnRightAll = new System.Windows.Forms.Button();
            this.btnLeftAll = new System.Windows.Forms.Button();
            this.btnLeftOne = new System.Windows.Forms.Button();
            this.lblSelectedDataLayers = new System.Windows.Forms.Label();
            this.listBoxSelectedDataLayers = new System.Windows.Forms.ListBox();
            this.lblAvailableDataLayers = new System.Windows.Forms.Label();
            this.treeViewAvailableDataLayers = new TriStateTreeView();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnNext = new System.Windows.Forms.Button();
            this.btCancel = new System.Windows.Forms.Button();
            this.MenuStripCurrentFileForPie = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.modifyToolStripMenuItemForPie = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItemForPie = new System.Windows.Forms.ToolStripMenuItem();
            this.currentFilePieChartTreeViewPopup = new LANVARIO.Map.View.TreeViewPopup();
            this.lblColumnValues = new System.Windows.Forms.Label();
            this.cmbColValues = new MapInfo.Windows.Controls.ComboBox();
            this.lblCurrentFileName = new System.Windows.Forms.Label();
            this.txtColumnValues = new MapInfo.Windows.Controls.TextBox();
            this.grpColumns.SuspendLayout();
            this.MenuStripCurrentFileForPie.SuspendLayout();
            this.currentFilePieChartTreeViewPopup.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblDataset
            // 
            this.lblDataset.AutoSize = true;
            this.lblDataset.Location = new System.Drawing.Point(12, 15);
            this.lblDataset.Name = "lblDataset";
            this.lblDataset.Size = new System.Drawing.Size(47, 13);
            this.lblDataset.TabIndex = 0;
            this.lblDataset.Text = "Dataset:";
            // 
            // cmbDataset
            // 
            this.cmbDataset.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbDataset.FormattingEnabled = true;
            this.cmbDataset.Location = new System.Drawing.Point(65, 12);
            this.cmbDataset.Name = "cmbDataset";
            this.cmbDataset.Size = new System.Drawing.Size(313, 21);
            this.cmbDataset.TabIndex = 1;
            this.cmbDataset.SelectedIndexChanged += new System.EventHandler(this.cmbDataset_SelectedIndexChanged);
            // 
            // grpColumns
            // 
            this.grpColumns.Controls.Add(this.btnDown);
            this.grpColumns.Controls.Add(this.btnUp);
            this.grpColumns.Controls.Add(this.btnRightOne);
            this.grpColumns.Controls.Add(this.btnRightAll);
            this.grpColumns.Controls.Add(this.btnLeftAll);
            this.grpColumns.Controls.Add(this.btnLeftOne);
            this.grpColumns.Controls.Add(this.lblSelectedDataLayers);
            this.grpColumns.Controls.Add(this.listBoxSelectedDataLayers);
            this.grpColumns.Controls.Add(this.lblAvailableDataLayers);
            this.grpColumns.Controls.Add(this.treeViewAvailableDataLayers);
            this.grpColumns.Location = new System.Drawing.Point(15, 39);
            this.grpColumns.Name = "grpColumns";
            this.grpColumns.Size = new System.Drawing.Size(613, 369);
            this.grpColumns.TabIndex = 2;
            this.grpColumns.TabStop = false;
            this.grpColumns.Text = "Columns";
            // 
            // btnDown
            // 
            this.btnDown.Location = new System.Drawing.Point(533, 340);
            this.btnDown.Name = "btnDown";
            this.btnDown.Size = new System.Drawing.Size(75, 23);
            this.btnDown.TabIndex = 9;
            this.btnDown.Text = "Down";
            this.btnDown.UseVisualStyleBackColor = true;
            this.btnDown.Click += new System.EventHandler(this.btnDown_Click);
            // 
            // btnUp
            // 
            this.btnUp.Location = new System.Drawing.Point(358, 340);
            this.btnUp.Name = "btnUp";
            this.btnUp.Size = new System.Drawing.Size(75, 23);
            this.btnUp.TabIndex = 8;
            this.btnUp.Text = "Up";
            this.btnUp.UseVisualStyleBackColor = true;
            this.btnUp.Click += new System.EventHandler(this.btnUp_Click);
            // 
            // btnRightOne
            // 
            this.btnRightOne.Location = new System.Drawing.Point(268, 199);
            this.btnRightOne.Name = "btnRightOne";
            this.btnRightOne.Size = new System.Drawing.Size(75, 23);
            this.btnRightOne.TabIndex = 7;
            this.btnRightOne.Text = "<";
            this.btnRightOne.UseVisualStyleBackColor = true;
            this.btnRightOne.Click += new System.EventHandler(this.btnRightOne_Click);
            // 
            // btnRightAll
            // 
            this.btnRightAll.Location = new System.Drawing.Point(268, 170);
            this.btnRightAll.Name = "btnRightAll";
            this.btnRightAll.Size = new System.Drawing.Size(75, 23);
            this.btnRightAll.TabIndex = 6;
            this.btnRightAll.Text = "<<";
            this.btnRightAll.UseVisualStyleBackColor = true;
            this.btnRightAll.Click += new System.EventHandler(this.btnRightAll_Click);
            // 
            // btnLeftAll
            // 
            this.btnLeftAll.Location = new System.Drawing.Point(268, 141);
            this.btnLeftAll.Name = "btnLeftAll";
            this.btnLeftAll.Size = new System.Drawing.Size(75, 23);
            this.btnLeftAll.TabIndex = 5;
            this.btnLeftAll.Text = ">";
            this.btnLeftAll.UseVisualStyleBackColor = true;
            this.btnLeftAll.Click += new System.EventHandler(this.btnLeftAll_Click);
            // 
            // btnLeftOne
            // 
            this.btnLeftOne.Location = new System.Drawing.Point(268, 112);
            this.btnLeftOne.Name = "btnLeftOne";
            this.btnLeftOne.Size = new System.Drawing.Size(75, 23);
            this.btnLeftOne.TabIndex = 4;
            this.btnLeftOne.Text = ">";
            this.btnLeftOne.UseVisualStyleBackColor = true;
            this.btnLeftOne.Visible = false;
            this.btnLeftOne.Click += new System.EventHandler(this.btnLeftOne_Click);
            // 
            // lblSelectedDataLayers
            // 
            this.lblSelectedDataLayers.AutoSize = true;
            this.lblSelectedDataLayers.Location = new System.Drawing.Point(353, 26);
            this.lblSelectedDataLayers.Name = "lblSelectedDataLayers";
            this.lblSelectedDataLayers.Size = new System.Drawing.Size(112, 13);
            this.lblSelectedDataLayers.TabIndex = 3;
            this.lblSelectedDataLayers.Text = "Selected Data Layers:";
            // 
            // listBoxSelectedDataLayers
            // 
            this.listBoxSelectedDataLayers.FormattingEnabled = true;
            this.listBoxSelectedDataLayers.Location = new System.Drawing.Point(356, 42);
            this.listBoxSelectedDataLayers.Name = "listBoxSelectedDataLayers";
            this.listBoxSelectedDataLayers.Size = new System.Drawing.Size(250, 290);
            this.listBoxSelectedDataLayers.TabIndex = 2;
            this.listBoxSelectedDataLayers.SelectedIndexChanged += new System.EventHandler(this.listBoxSelectedDataLayers_SelectedIndexChanged);
            // 
            // lblAvailableDataLayers
            // 
            this.lblAvailableDataLayers.AutoSize = true;
            this.lblAvailableDataLayers.Location = new System.Drawing.Point(6, 26);
            this.lblAvailableDataLayers.Name = "lblAvailableDataLayers";
            this.lblAvailableDataLayers.Size = new System.Drawing.Size(116, 13);
            this.lblAvailableDataLayers.TabIndex = 1;
            this.lblAvailableDataLayers.Text = "Available Data Layers: ";
            // 
            // treeViewAvailableDataLayers
            // 
            this.treeViewAvailableDataLayers.CheckBoxes = true;
            this.treeViewAvailableDataLayers.CheckedImageIndex = 6;
            this.treeViewAvailableDataLayers.ImageIndex = 7;
            this.treeViewAvailableDataLayers.ImageList = this.imageList1;
            this.treeViewAvailableDataLayers.IndeterminateImageIndex = 4;
            this.treeViewAvailableDataLayers.Location = new System.Drawing.Point(6, 42);
            this.treeViewAvailableDataLayers.Name = "treeViewAvailableDataLayers";
            this.treeViewAvailableDataLayers.SelectedImageIndex = 7;
            this.treeViewAvailableDataLayers.Size = new System.Drawing.Size(250, 290);
            this.treeViewAvailableDataLayers.TabIndex = 0;
            this.treeViewAvailableDataLayers.UncheckedImageIndex = 5;
            this.treeViewAvailableDataLayers.UseCustomImages = true;
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Fuchsia;
            this.imageList1.Images.SetKeyName(0, "folder.gif");
            this.imageList1.Images.SetKeyName(1, "folder-open.gif");
            this.imageList1.Images.SetKeyName(2, "file_icon.gif");
            this.imageList1.Images.SetKeyName(3, "file.jpg");
            this.imageList1.Images.SetKeyName(4, "checkbox-calc.gif");
            this.imageList1.Images.SetKeyName(5, "checkbox-off.gif");
            this.imageList1.Images.SetKeyName(6, "checkbox-on.gif");
            this.imageList1.Images.SetKeyName(7, "images.jpg");
            this.imageList1.Images.SetKeyName(8, "radiobutton.jpg");
            this.imageList1.Images.SetKeyName(9, "RadioButton.png");
            this.imageList1.Images.SetKeyName(10, "checkboxoff.gif");
            // 
            // btnNext
            // 
            this.btnNext.Location = new System.Drawing.Point(467, 414);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(75, 23);
            this.btnNext.TabIndex = 11;
            this.btnNext.Text = "Ok";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // btCancel
            // 
            this.btCancel.Location = new System.Drawing.Point(548, 414);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 23);
            this.btCancel.TabIndex = 12;
            this.btCancel.Text = "Cancel";
            this.btCancel.UseVisualStyleBackColor = true;
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
            // 
            // MenuStripCurrentFileForPie
            // 
            this.MenuStripCurrentFileForPie.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.modifyToolStripMenuItemForPie,
            this.deleteToolStripMenuItemForPie});
            this.MenuStripCurrentFileForPie.Name = "MenuStripCurrentFileForPie";
            this.MenuStripCurrentFileForPie.Size = new System.Drawing.Size(113, 48);
            // 
            // modifyToolStripMenuItemForPie
            // 
            this.modifyToolStripMenuItemForPie.Name = "modifyToolStripMenuItemForPie";
            this.modifyToolStripMenuItemForPie.Size = new System.Drawing.Size(112, 22);
            this.modifyToolStripMenuItemForPie.Text = "Modify";
            this.modifyToolStripMenuItemForPie.Click += new System.EventHandler(this.modifyToolStripMenuItemForPie_Click);
            // 
            // deleteToolStripMenuItemForPie
            // 
            this.deleteToolStripMenuItemForPie.Name = "deleteToolStripMenuItemForPie";
            this.deleteToolStripMenuItemForPie.Size = new System.Drawing.Size(112, 22);
            this.deleteToolStripMenuItemForPie.Text = "Delete";
            this.deleteToolStripMenuItemForPie.Click += new System.EventHandler(this.deleteToolStripMenuItemForPie_Click);
            // 
            // currentFilePieChartTreeViewPopup
            // 
            this.currentFilePieChartTreeViewPopup.BackColor = System.Drawing.Color.Khaki;
            this.currentFilePieChartTreeViewPopup.Controls.Add(this.lblColumnValues);
            this.currentFilePieChartTreeViewPopup.Controls.Add(this.cmbColValues);
            this.currentFilePieChartTreeViewPopup.Controls.Add(this.lblCurrentFileName);
            this.currentFilePieChartTreeViewPopup.Controls.Add(this.txtColumnValues);
            this.currentFilePieChartTreeViewPopup.Location = new System.Drawing.Point(25, 662);
            this.currentFilePieChartTreeViewPopup.Name = "currentFilePieChartTreeViewPopup";
            this.currentFilePieChartTreeViewPopup.Size = new System.Drawing.Size(240, 330);
            this.currentFilePieChartTreeViewPopup.TabIndex = 13;
            this.currentFilePieChartTreeViewPopup.Title = "Columns";
            this.currentFilePieChartTreeViewPopup.TreeNodes = new TriStateTreeNode[0];
            // 
            // lblColumnValues
            // 
            this.lblColumnValues.AutoSize = true;
            this.lblColumnValues.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblColumnValues.Location = new System.Drawing.Point(25, 962);
            this.lblColumnValues.Name = "lblColumnValues";
            this.lblColumnValues.Size = new System.Drawing.Size(90, 13);
            this.lblColumnValues.TabIndex = 5;
            this.lblColumnValues.Text = "Column Values";
            // 
            // cmbColValues
            // 
            this.cmbColValues.Items.AddRange(new object[] {
            "Count",
            "Amount"});
            this.cmbColValues.Location = new System.Drawing.Point(0, 0);
            this.cmbColValues.Name = "cmbColValues";
            this.cmbColValues.Size = new System.Drawing.Size(230, 21);
            this.cmbColValues.TabIndex = 6;
            this.cmbColValues.Text = "Count";
            // 
            // lblCurrentFileName
            // 
            this.lblCurrentFileName.AutoSize = true;
            this.lblCurrentFileName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCurrentFileName.Location = new System.Drawing.Point(25, 962);
            this.lblCurrentFileName.Name = "lblCurrentFileName";
            this.lblCurrentFileName.Size = new System.Drawing.Size(108, 13);
            this.lblCurrentFileName.TabIndex = 7;
            this.lblCurrentFileName.Text = "Current File Name";
            // 
            // txtColumnValues
            // 
            this.txtColumnValues.Location = new System.Drawing.Point(25, 982);
            this.txtColumnValues.Name = "txtColumnValues";
            this.txtColumnValues.Size = new System.Drawing.Size(230, 20);
            this.txtColumnValues.TabIndex = 8;
            // 
            // CreatePieChartWizard
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(635, 449);
            this.Controls.Add(this.grpColumns);
            this.Controls.Add(this.btCancel);
            this.Controls.Add(this.cmbDataset);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.lblDataset);
            this.Controls.Add(this.currentFilePieChartTreeViewPopup);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CreatePieChartWizard";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Create a Pie Chart";
            this.grpColumns.ResumeLayout(false);
            this.grpColumns.PerformLayout();
            this.MenuStripCurrentFileForPie.ResumeLayout(false);
            this.currentFilePieChartTreeViewPopup.ResumeLayout(false);
            this.currentFilePieChartTreeViewPopup.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblDataset;
        private System.Windows.Forms.ComboBox cmbDataset;
        private System.Windows.Forms.GroupBox grpColumns;
        private System.Windows.Forms.Button btnRightOne;
        private System.Windows.Forms.Button btnRightAll;
        private System.Windows.Forms.Button btnLeftAll;
        private System.Windows.Forms.Button btnLeftOne;
        private System.Windows.Forms.Label lblSelectedDataLayers;
        private System.Windows.Forms.ListBox listBoxSelectedDataLayers;
        private System.Windows.Forms.Label lblAvailableDataLayers;
        private TriStateTreeView treeViewAvailableDataLayers;
        private System.Windows.Forms.Button btnDown;
        private System.Windows.Forms.Button btnUp;
        private System.Windows.Forms.Button btnNext;
        private System.Windows.Forms.Button btCancel;
        private System.Windows.Forms.ImageList imageList1;
        private LANVARIO.Map.View.TreeViewPopup currentFilePieChartTreeViewPopup;
        private System.Windows.Forms.ContextMenuStrip MenuStripCurrentFileForPie;
        private System.Windows.Forms.ToolStripMenuItem modifyToolStripMenuItemForPie;
        private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItemForPie;
        private System.Windows.Forms.Label lblColumnValues;
        private MapInfo.Windows.Controls.ComboBox cmbColValues;
        private System.Windows.Forms.Label lblCurrentFileName;
        private MapInfo.Windows.Controls.TextBox txtColumnValues;
    }
}

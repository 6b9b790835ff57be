namespace LANVARIO.Map.Controls
{
    partial class PrintAndExportDialog
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PrintAndExportDialog));
            this.btnRightOne = new System.Windows.Forms.Button();
            this.btnRightAll = new System.Windows.Forms.Button();
            this.btnLeftAll = new System.Windows.Forms.Button();
            this.btnLeftOne = new System.Windows.Forms.Button();
            this.lblSelectedDataLayers = new System.Windows.Forms.Label();
            this.listBoxSelectedDataLayers = new System.Windows.Forms.ListBox();
            this.btCancel = new System.Windows.Forms.Button();
            this.lblAvailableDataLayers = new System.Windows.Forms.Label();
            this.treeViewAvailableDataLayers = new TriStateTreeView();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnPrint = new System.Windows.Forms.Button();
            this.btnExport = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // btnRightOne
            // 
            this.btnRightOne.Location = new System.Drawing.Point(269, 163);
            this.btnRightOne.Name = "btnRightOne";
            this.btnRightOne.Size = new System.Drawing.Size(75, 23);
            this.btnRightOne.TabIndex = 7;
            this.btnRightOne.Text = "<";
            this.btnRightOne.UseVisualStyleBackColor = true;
            this.btnRightOne.Click += new System.EventHandler(this.ButttonRightOne_Click);
            // 
            // btnRightAll
            // 
            this.btnRightAll.Location = new System.Drawing.Point(269, 134);
            this.btnRightAll.Name = "btnRightAll";
            this.btnRightAll.Size = new System.Drawing.Size(75, 23);
            this.btnRightAll.TabIndex = 6;
            this.btnRightAll.Text = "<<";
            this.btnRightAll.UseVisualStyleBackColor = true;
            this.btnRightAll.Click += new System.EventHandler(this.ButtonRightAll_Click);
            // 
            // btnLeftAll
            // 
            this.btnLeftAll.Location = new System.Drawing.Point(269, 105);
            this.btnLeftAll.Name = "btnLeftAll";
            this.btnLeftAll.Size = new System.Drawing.Size(75, 23);
            this.btnLeftAll.TabIndex = 5;
            this.btnLeftAll.Text = ">>";
            this.btnLeftAll.UseVisualStyleBackColor = true;
            this.btnLeftAll.Click += new System.EventHandler(this.btnLeftAll_Click);
            // 
            // btnLeftOne
            // 
            this.btnLeftOne.Location = new System.Drawing.Point(269, 76);
            this.btnLeftOne.Name = "btnLeftOne";
            this.btnLeftOne.Size = new System.Drawing.Size(75, 23);
            this.btnLeftOne.TabIndex = 4;
            this.btnLeftOne.Text = ">";
            this.btnLeftOne.UseVisualStyleBackColor = true;
            this.btnLeftOne.Click += new System.EventHandler(this.ButtonLeftOne_Click);
            // 
            // lblSelectedDataLayers
            // 
            this.lblSelectedDataLayers.AutoSize = true;
            this.lblSelectedDataLayers.Location = new System.Drawing.Point(353, 9);
            this.lblSelectedDataLayers.Name = "lblSelectedDataLayers";
            this.lblSelectedDataLayers.Size = new System.Drawing.Size(144, 13);
            this.lblSelectedDataLayers.TabIndex = 3;
            this.lblSelectedDataLayers.Text = "Selected Assessment Areas :";
            // 
            // listBoxSelectedDataLayers
            // 
            this.listBoxSelectedDataLayers.FormattingEnabled = true;
            this.listBoxSelectedDataLayers.Location = new System.Drawing.Point(356, 25);
            this.listBoxSelectedDataLayers.Name = "listBoxSelectedDataLayers";
            this.listBoxSelectedDataLayers.Size = new System.Drawing.Size(250, 238);
            this.listBoxSelectedDataLayers.TabIndex = 2;
            // 
            // btCancel
            // 
            this.btCancel.Location = new System.Drawing.Point(368, 294);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 23);
            this.btCancel.TabIndex = 18;
            this.btCancel.Text = "Cancel";
            this.btCancel.UseVisualStyleBackColor = true;
            this.btCancel.Click += new System.EventHandler(this.ButtonCancel_Click);
            // 
            // lblAvailableDataLayers
            // 
            this.lblAvailableDataLayers.AutoSize = true;
            this.lblAvailableDataLayers.Location = new System.Drawing.Point(6, 9);
            this.lblAvailableDataLayers.Name = "lblAvailableDataLayers";
            this.lblAvailableDataLayers.Size = new System.Drawing.Size(148, 13);
            this.lblAvailableDataLayers.TabIndex = 1;
            this.lblAvailableDataLayers.Text = "Available Assessment Areas : ";
            // 
            // treeViewAvailableDataLayers
            // 
            this.treeViewAvailableDataLayers.CheckBoxes = true;
            this.treeViewAvailableDataLayers.CheckedImageIndex = 6;
            this.treeViewAvailableDataLayers.ImageIndex = 7;
            this.treeViewAvailableDataLayers.ImageList = this.imageList1;
            this.treeViewAvailableDataLayers.IndeterminateImageIndex = 4;
            this.treeViewAvailableDataLayers.Location = new System.Drawing.Point(6, 25);
            this.treeViewAvailableDataLayers.Name = "treeViewAvailableDataLayers";
            this.treeViewAvailableDataLayers.SelectedImageIndex = 2;
            this.treeViewAvailableDataLayers.Size = new System.Drawing.Size(250, 240);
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
            // btnPrint
            // 
            this.btnPrint.Location = new System.Drawing.Point(193, 294);
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new System.Drawing.Size(75, 23);
            this.btnPrint.TabIndex = 17;
            this.btnPrint.Text = "Print";
            this.btnPrint.UseVisualStyleBackColor = true;
            this.btnPrint.Click += new System.EventHandler(this.ButtonNext_Click);
            // 
            // btnExport
            // 
            this.btnExport.Location = new System.Drawing.Point(281, 294);
            this.btnExport.Name = "btnExport";
            this.btnExport.Size = new System.Drawing.Size(75, 23);
            this.btnExport.TabIndex = 20;
            this.btnExport.Text = "Export";
            this.btnExport.UseVisualStyleBackColor = true;
            this.btnExport.Click += new System.EventHandler(this.ButtonExport_Click);
            // 
            // PrintAndExportDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(615, 323);
            this.Controls.Add(this.btnRightOne);
            this.Controls.Add(this.btnRightAll);
            this.Controls.Add(this.btnLeftAll);
            this.Controls.Add(this.btnLeftOne);
            this.Controls.Add(this.lblSelectedDataLayers);
            this.Controls.Add(this.listBoxSelectedDataLayers);
            this.Controls.Add(this.lblAvailableDataLayers);
            this.Controls.Add(this.treeViewAvailableDataLayers);
            this.Controls.Add(this.btnExport);
            this.Controls.Add(this.btCancel);
            this.Controls.Add(this.btnPrint);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "PrintAndExportDialog";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Select Assessment Areas";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button btnRightOne;
        private System.Windows.Forms.Button btnRightAll;
        private System.Windows.Forms.Button btnLeftAll;
        private System.Windows.Forms.Button btnLeftOne;
        private System.Windows.Forms.Label lblSelectedDataLayers;
        private System.Windows.Forms.ListBox listBoxSelectedDataLayers;
        private System.Windows.Forms.Button btCancel;
        private System.Windows.Forms.Label lblAvailableDataLayers;
        private TriStateTreeView treeViewAvailableDataLayers;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Button btnPrint;
        private System.Windows.Forms.Button btnExport;
    }
}


namespace LANVARIO.Map.Controls
{
    partial class PrintAndExportTimeScale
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
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PrintAndExportDialog));
            this.btnRightOne = new System.Windows.Forms.Button();
            this.btnRightAll = new System.Windows.Forms.Button();
            this.btnLeftAll = new System.Windows.Forms.Button();
            this.btnLeftOne = new System.Windows.Forms.Button();
            this.lblSelectedIntervals = new System.Windows.Forms.Label();
            this.treeViewSelectedIntervals = new TriStateTreeView();
            this.btCancel = new System.Windows.Forms.Button();
            this.lblAvailableIntervals = new System.Windows.Forms.Label();
            this.treeViewAvailableIntervals = new TriStateTreeView();
            this.btnPrint = new System.Windows.Forms.Button();
            this.btnExport = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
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
            this.btnRightOne.Click += new System.EventHandler(this.ButtonRightOne_Click);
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
            this.btnLeftAll.Click += new System.EventHandler(this.ButtonLeftAll_Click);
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
            // lblSelectedIntervals
            // 
            this.lblSelectedIntervals.AutoSize = true;
            this.lblSelectedIntervals.Location = new System.Drawing.Point(353, 9);
            this.lblSelectedIntervals.Name = "lblSelectedIntervals";
            this.lblSelectedIntervals.Size = new System.Drawing.Size(98, 13);
            this.lblSelectedIntervals.TabIndex = 3;
            this.lblSelectedIntervals.Text = "Selected Intervals :";
            // 
            // treeViewSelectedIntervals
            // 
            this.treeViewSelectedIntervals.CheckBoxes = true;
            this.treeViewSelectedIntervals.CheckedImageIndex = 6;
            this.treeViewSelectedIntervals.ImageIndex = 7;
            this.treeViewSelectedIntervals.ImageList = this.imageList1;
            this.treeViewSelectedIntervals.IndeterminateImageIndex = 4;
            this.treeViewSelectedIntervals.SelectedImageIndex = 7;
            this.treeViewSelectedIntervals.Location = new System.Drawing.Point(356, 25);
            this.treeViewSelectedIntervals.Name = "treeViewSelectedIntervals";
            this.treeViewSelectedIntervals.Size = new System.Drawing.Size(247, 240);
            this.treeViewSelectedIntervals.TabIndex = 0;
            this.treeViewSelectedIntervals.UncheckedImageIndex = 5;
            this.treeViewSelectedIntervals.UseCustomImages = true;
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
            // lblAvailableIntervals
            // 
            this.lblAvailableIntervals.AutoSize = true;
            this.lblAvailableIntervals.Location = new System.Drawing.Point(6, 9);
            this.lblAvailableIntervals.Name = "lblAvailableIntervals";
            this.lblAvailableIntervals.Size = new System.Drawing.Size(96, 13);
            this.lblAvailableIntervals.TabIndex = 1;
            this.lblAvailableIntervals.Text = "Available Intervals:";
            // 
            // treeViewAvailableIntervals
            // 
            this.treeViewAvailableIntervals.CheckBoxes = true;
            this.treeViewAvailableIntervals.CheckedImageIndex = 6;
            this.treeViewAvailableIntervals.ImageIndex = 7;
            this.treeViewAvailableIntervals.ImageList = this.imageList1;
            this.treeViewAvailableIntervals.IndeterminateImageIndex = 4;
            this.treeViewAvailableIntervals.SelectedImageIndex = 7;
            this.treeViewAvailableIntervals.Location = new System.Drawing.Point(9, 25);
            this.treeViewAvailableIntervals.Name = "treeViewAvailableIntervals";
            this.treeViewAvailableIntervals.Size = new System.Drawing.Size(247, 240);
            this.treeViewAvailableIntervals.TabIndex = 0;
            this.treeViewAvailableIntervals.UncheckedImageIndex = 5;
            this.treeViewAvailableIntervals.UseCustomImages = true;
            // 
            // btnPrint
            // 
            this.btnPrint.Location = new System.Drawing.Point(193, 294);
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new System.Drawing.Size(75, 23);
            this.btnPrint.TabIndex = 17;
            this.btnPrint.Text = "Print";
            this.btnPrint.UseVisualStyleBackColor = true;
            this.btnPrint.Click += new System.EventHandler(this.ButtonPrint_Click);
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
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Fuchsia;
            this.imageList1.Images.SetKeyName(0, "folder.gif");
            this.imageList1.Images.SetKeyName(1, "folder-open.gif");
            this.imageList1.Images.SetKeyName(3, "file.jpg");
            this.imageList1.Images.SetKeyName(4, "checkbox-calc.gif");
            this.imageList1.Images.SetKeyName(5, "checkbox-off.gif");
            this.imageList1.Images.SetKeyName(6, "checkbox-on.gif");
            this.imageList1.Images.SetKeyName(7, "images.jpg");
            this.imageList1.Images.SetKeyName(8, "radiobutton.jpg");
            this.imageList1.Images.SetKeyName(9, "RadioButton.png");
            this.imageList1.Images.SetKeyName(10, "checkboxoff.gif");
            // 
            // PrintAndExportTimeScale
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(615, 323);
            this.Controls.Add(this.btnRightOne);
            this.Controls.Add(this.btnRightAll);
            this.Controls.Add(this.btnLeftAll);
            this.Controls.Add(this.btnLeftOne);
            this.Controls.Add(this.lblSelectedIntervals);
            this.Controls.Add(this.treeViewSelectedIntervals);
            this.Controls.Add(this.lblAvailableIntervals);
            this.Controls.Add(this.treeViewAvailableIntervals);
            this.Controls.Add(this.btnExport);
            this.Controls.Add(this.btCancel);
            this.Controls.Add(this.btnPrint);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "PrintAndExportTimeScale";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Select Time Intervals";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button btnRightOne;
        private System.Windows.Forms.Button btnRightAll;
        private System.Windows.Forms.Button btnLeftAll;
        private System.Windows.Forms.Button btnLeftOne;
        private System.Windows.Forms.Label lblSelectedIntervals;
        private TriStateTreeView treeViewSelectedIntervals;
        private System.Windows.Forms.Button btCancel;
        private System.Windows.Forms.Label lblAvailableIntervals;
        private TriStateTreeView treeViewAvailableIntervals;
        private System.Windows.Forms.Button btnPrint;
        private System.Windows.Forms.Button btnExport;
        private System.Windows.Forms.ImageList imageList1;
    }
}

namespace LANVARIO.Map.Controls
{
    partial class CustomCoordinate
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

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomCoordinate));
            this.btnModify = new System.Windows.Forms.Button();
            this.btnDelete = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.listBoxFile = new TriStateTreeView();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnModify
            // 
            this.btnModify.Location = new System.Drawing.Point(293, 19);
            this.btnModify.Name = "btnModify";
            this.btnModify.Size = new System.Drawing.Size(75, 23);
            this.btnModify.TabIndex = 1;
            this.btnModify.Text = "Modify";
            this.btnModify.UseVisualStyleBackColor = true;
            this.btnModify.Click += new System.EventHandler(this.btnModify_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Location = new System.Drawing.Point(293, 71);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(75, 23);
            this.btnDelete.TabIndex = 2;
            this.btnDelete.Text = "Delete";
            this.btnDelete.UseVisualStyleBackColor = true;
            this.btnDelete.Visible = false;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(293, 45);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(75, 23);
            this.btnAdd.TabIndex = 3;
            this.btnAdd.Text = "Add...";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Visible = false;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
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
            this.imageList1.Images.SetKeyName(10, "file_document_paper_red_g38055.png");
            this.imageList1.Images.SetKeyName(11, "file_16x16.gif");
            this.imageList1.Images.SetKeyName(12, "document.png");
            this.imageList1.Images.SetKeyName(13, "uncheck2.png");
            // 
            // listBoxFile
            // 
            this.listBoxFile.CheckedImageIndex = 10;
            this.listBoxFile.ImageIndex = 13;
            this.listBoxFile.ImageList = this.imageList1;
            this.listBoxFile.IndeterminateImageIndex = 10;
            this.listBoxFile.Location = new System.Drawing.Point(12, 8);
            this.listBoxFile.Name = "listBoxFile";
            this.listBoxFile.SelectedImageIndex = 10;
            this.listBoxFile.Size = new System.Drawing.Size(233, 291);
            this.listBoxFile.TabIndex = 5;
            this.listBoxFile.UncheckedImageIndex = 10;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.listBoxFile);
            this.groupBox1.Controls.Add(this.btnModify);
            this.groupBox1.Controls.Add(this.btnDelete);
            this.groupBox1.Controls.Add(this.btnAdd);
            this.groupBox1.Location = new System.Drawing.Point(3, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(389, 312);
            this.groupBox1.TabIndex = 6;
            this.groupBox1.TabStop = false;
            // 
            // CustomCoordinate
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox1);
            this.Name = "CustomCoordinate";
            this.Size = new System.Drawing.Size(404, 315);
            this.Load += new System.EventHandler(this.CustomCoordinate_Load);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnModify;
        private System.Windows.Forms.Button btnDelete;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.ImageList imageList1;
        private TriStateTreeView listBoxFile;
        private System.Windows.Forms.GroupBox groupBox1;
    }
}

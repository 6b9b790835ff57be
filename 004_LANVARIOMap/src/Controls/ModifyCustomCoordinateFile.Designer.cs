namespace LANVARIO.Map.Controls
{
    partial class ModifyCustomCoordinateFile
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

        private void InitializeComponent()
        {
            this.btnOK = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.styleSampleBitmapButtonSymbol = new MapInfo.Windows.Controls.StyleSampleBitmapButton();
            this.txtFileName = new System.Windows.Forms.TextBox();
            this.lblName = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonSymbol)).BeginInit();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(229, 118);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(68, 23);
            this.btnOK.TabIndex = 0;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.styleSampleBitmapButtonSymbol);
            this.groupBox1.Controls.Add(this.txtFileName);
            this.groupBox1.Controls.Add(this.lblName);
            this.groupBox1.Location = new System.Drawing.Point(12, 12);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(386, 100);
            this.groupBox1.TabIndex = 5;
            this.groupBox1.TabStop = false;
            // 
            // styleSampleBitmapButtonSymbol
            // 
            this.styleSampleBitmapButtonSymbol.ButtonType = default(MapInfo.Windows.Controls.CustomBitmapButton.Types);
            this.styleSampleBitmapButtonSymbol.FlatMode = false;
            this.styleSampleBitmapButtonSymbol.Image = null;
            this.styleSampleBitmapButtonSymbol.Location = new System.Drawing.Point(317, 19);
            this.styleSampleBitmapButtonSymbol.Name = "styleSampleBitmapButtonSymbol";
            this.styleSampleBitmapButtonSymbol.PaintFocusRectangle = false;
            this.styleSampleBitmapButtonSymbol.Size = new System.Drawing.Size(40, 35);
            this.styleSampleBitmapButtonSymbol.TabIndex = 4;
            this.styleSampleBitmapButtonSymbol.Toggled = false;
            this.styleSampleBitmapButtonSymbol.Click += new System.EventHandler(this.styleSampleBitmapButtonSymbol_Click);
            // 
            // txtFileName
            // 
            this.txtFileName.Location = new System.Drawing.Point(78, 28);
            this.txtFileName.Name = "txtFileName";
            this.txtFileName.Size = new System.Drawing.Size(233, 20);
            this.txtFileName.TabIndex = 0;
            this.txtFileName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtFileName_KeyPress);
            // 
            // lblName
            // 
            this.lblName.AutoSize = true;
            this.lblName.Location = new System.Drawing.Point(22, 30);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(35, 13);
            this.lblName.TabIndex = 1;
            this.lblName.Text = "Name";
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(303, 118);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // ModifyCustomCoordinateFile
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(410, 159);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ModifyCustomCoordinateFile";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Modify";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ModifyCustomCoordinateFile_FormClosing);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonSymbol)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.GroupBox groupBox1;
        private MapInfo.Windows.Controls.StyleSampleBitmapButton styleSampleBitmapButtonSymbol;
        private System.Windows.Forms.TextBox txtFileName;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.Button btnCancel;
    }
}

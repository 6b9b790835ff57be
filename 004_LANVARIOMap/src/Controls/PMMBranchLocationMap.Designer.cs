namespace LANVARIO.Map.Controls
{
    partial class PMMBranchLocationMap
    {
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.LinkLabel lnkSelectBranchFile;
        private System.Windows.Forms.LinkLabel lnkGenerateBranchReport;
        private System.Windows.Forms.Button btnDrawCircles;
        private System.Windows.Forms.Button btnClearAll;
        private System.Windows.Forms.Label lblDRAEB;
        private System.Windows.Forms.Label lblMiles;
        private System.Windows.Forms.TextBox txtMiles;
        private System.Windows.Forms.Label lblCurrentBranchFile;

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
            this.lnkSelectBranchFile = new System.Windows.Forms.LinkLabel();
            this.lnkGenerateBranchReport = new System.Windows.Forms.LinkLabel();
            this.btnDrawCircles = new System.Windows.Forms.Button();
            this.btnClearAll = new System.Windows.Forms.Button();
            this.lblDRAEB = new System.Windows.Forms.Label();
            this.lblMiles = new System.Windows.Forms.Label();
            this.txtMiles = new System.Windows.Forms.TextBox();
            this.lblCurrentBranchFile = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lnkSelectBranchFile
            // 
            this.lnkSelectBranchFile.AutoSize = true;
            this.lnkSelectBranchFile.Location = new System.Drawing.Point(12, 3);
            this.lnkSelectBranchFile.Name = "lnkSelectBranchFile";
            this.lnkSelectBranchFile.Size = new System.Drawing.Size(65, 13);
            this.lnkSelectBranchFile.TabIndex = 4;
            this.lnkSelectBranchFile.TabStop = true;
            this.lnkSelectBranchFile.Text = "Select a File";
            this.lnkSelectBranchFile.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkSelectBranchFile_LinkClicked);
            // 
            // lnkGenerateBranchReport
            // 
            this.lnkGenerateBranchReport.AutoSize = true;
            this.lnkGenerateBranchReport.Location = new System.Drawing.Point(570, 3);
            this.lnkGenerateBranchReport.Name = "lnkGenerateBranchReport";
            this.lnkGenerateBranchReport.Size = new System.Drawing.Size(83, 13);
            this.lnkGenerateBranchReport.TabIndex = 6;
            this.lnkGenerateBranchReport.TabStop = true;
            this.lnkGenerateBranchReport.Text = "Location Report";
            this.lnkGenerateBranchReport.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkGenerateBranchReport_LinkClicked);
            // 
            // btnDrawCircles
            // 
            this.btnDrawCircles.Location = new System.Drawing.Point(216, 29);
            this.btnDrawCircles.Name = "btnDrawCircles";
            this.btnDrawCircles.Size = new System.Drawing.Size(83, 23);
            this.btnDrawCircles.TabIndex = 7;
            this.btnDrawCircles.Text = "Draw Circles";
            this.btnDrawCircles.UseVisualStyleBackColor = true;
            this.btnDrawCircles.Click += new System.EventHandler(this.btnDrawCircles_Click);
            // 
            // btnClearAll
            // 
            this.btnClearAll.Location = new System.Drawing.Point(305, 29);
            this.btnClearAll.Name = "btnClearAll";
            this.btnClearAll.Size = new System.Drawing.Size(75, 23);
            this.btnClearAll.TabIndex = 8;
            this.btnClearAll.Text = "Clear";
            this.btnClearAll.UseVisualStyleBackColor = true;
            this.btnClearAll.Click += new System.EventHandler(this.btnClearAll_Click);
            // 
            // lblDRAEB
            // 
            this.lblDRAEB.AutoSize = true;
            this.lblDRAEB.Location = new System.Drawing.Point(214, 3);
            this.lblDRAEB.Name = "lblDRAEB";
            this.lblDRAEB.Size = new System.Drawing.Size(191, 13);
            this.lblDRAEB.TabIndex = 9;
            this.lblDRAEB.Text = "Desired Radius Around Each Location:";
            // 
            // lblMiles
            // 
            this.lblMiles.AutoSize = true;
            this.lblMiles.Location = new System.Drawing.Point(460, 6);
            this.lblMiles.Name = "lblMiles";
            this.lblMiles.Size = new System.Drawing.Size(31, 13);
            this.lblMiles.TabIndex = 10;
            this.lblMiles.Text = "Miles";
            // 
            // txtMiles
            // 
            this.txtMiles.Location = new System.Drawing.Point(406, 0);
            this.txtMiles.Name = "txtMiles";
            this.txtMiles.Size = new System.Drawing.Size(52, 20);
            this.txtMiles.TabIndex = 12;
            this.txtMiles.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.txtMiles.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtMiles_KeyPress);
            // 
            // lblCurrentBranchFile
            // 
            this.lblCurrentBranchFile.AutoSize = true;
            this.lblCurrentBranchFile.Location = new System.Drawing.Point(13, 29);
            this.lblCurrentBranchFile.Name = "lblCurrentBranchFile";
            this.lblCurrentBranchFile.Size = new System.Drawing.Size(0, 13);
            this.lblCurrentBranchFile.TabIndex = 13;
            this.lblCurrentBranchFile.Tag = " ";
            // 
            // PMMBranchLocationMap
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblCurrentBranchFile);
            this.Controls.Add(this.txtMiles);
            this.Controls.Add(this.lblMiles);
            this.Controls.Add(this.lblDRAEB);
            this.Controls.Add(this.btnClearAll);
            this.Controls.Add(this.btnDrawCircles);
            this.Controls.Add(this.lnkGenerateBranchReport);
            this.Controls.Add(this.lnkSelectBranchFile);
            this.Name = "PMMBranchLocationMap";
            this.Size = new System.Drawing.Size(936, 77);
            this.Load += new System.EventHandler(this.PMMBranchLocationMap_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

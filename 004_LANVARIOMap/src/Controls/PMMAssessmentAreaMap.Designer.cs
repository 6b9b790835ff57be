namespace LANVARIO.Map.Controls
{
    partial class PMMAssessmentAreaMap
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.LinkLabel linkPrintExport;

        private System.Windows.Forms.CheckBox chkTract;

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

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.linkPrintExport = new System.Windows.Forms.LinkLabel();
            this.chkTract = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // linkPrintExport
            // 
            this.linkPrintExport.AutoSize = true;
            this.linkPrintExport.Location = new System.Drawing.Point(21, 10);
            this.linkPrintExport.Name = "linkPrintExport";
            this.linkPrintExport.Size = new System.Drawing.Size(63, 13);
            this.linkPrintExport.TabIndex = 0;
            this.linkPrintExport.TabStop = true;
            this.linkPrintExport.Text = "Print/Export";
            this.linkPrintExport.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkPrintExport_LinkClicked);
            // 
            // chkTract
            // 
            this.chkTract.AutoSize = true;
            this.chkTract.Location = new System.Drawing.Point(207, 9);
            this.chkTract.Name = "chkTract";
            this.chkTract.Size = new System.Drawing.Size(241, 17);
            this.chkTract.TabIndex = 1;
            this.chkTract.Text = "Include tracts outside the assessment area";
            this.chkTract.UseVisualStyleBackColor = true;
            this.chkTract.CheckedChanged += new System.EventHandler(this.chkTract_CheckedChanged);
            // 
            // PMMAssessmentAreaMap
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chkTract);
            this.Controls.Add(this.linkPrintExport);
            this.Name = "PMMAssessmentAreaMap";
            this.Size = new System.Drawing.Size(863, 40);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}

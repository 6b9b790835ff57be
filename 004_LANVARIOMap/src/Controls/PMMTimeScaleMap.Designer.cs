namespace LANVARIO.Map.Controls
{
    partial class PMMTimeScaleMap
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
            this.lblAnalysisField = new System.Windows.Forms.Label();
            this.cmbAnalysisField = new System.Windows.Forms.ComboBox();
            this.lnkPrintExport = new System.Windows.Forms.LinkLabel();
            this.macTrackBar2 = new LANVARIO.Windows.MACUI.MACTrackBar();
            this.SuspendLayout();
            // 
            // lblAnalysisField
            // 
            this.lblAnalysisField.Location = new System.Drawing.Point(8, 11);
            this.lblAnalysisField.Name = "lblAnalysisField";
            this.lblAnalysisField.Size = new System.Drawing.Size(76, 13);
            this.lblAnalysisField.TabIndex = 0;
            this.lblAnalysisField.Text = "Analysis Field:";
            // 
            // cmbAnalysisField
            // 
            this.cmbAnalysisField.FormattingEnabled = true;
            this.cmbAnalysisField.Location = new System.Drawing.Point(90, 8);
            this.cmbAnalysisField.Name = "cmbAnalysisField";
            this.cmbAnalysisField.Size = new System.Drawing.Size(128, 21);
            this.cmbAnalysisField.TabIndex = 1;
            this.cmbAnalysisField.SelectedIndexChanged += new System.EventHandler(this.cmbAnalysisField_SelectedIndexChanged);
            // 
            // lnkPrintExport
            // 
            this.lnkPrintExport.AutoSize = true;
            this.lnkPrintExport.Location = new System.Drawing.Point(8, 33);
            this.lnkPrintExport.Name = "lnkPrintExport";
            this.lnkPrintExport.Size = new System.Drawing.Size(63, 13);
            this.lnkPrintExport.TabIndex = 7;
            this.lnkPrintExport.TabStop = true;
            this.lnkPrintExport.Text = "Print/Export";
            this.lnkPrintExport.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkPrintExport_LinkClicked);
            // 
            // macTrackBar2
            // 
            this.macTrackBar2.BackColor = System.Drawing.Color.Transparent;
            this.macTrackBar2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.macTrackBar2.BorderColor = System.Drawing.Color.Transparent;
            this.macTrackBar2.Font = new System.Drawing.Font("Verdana", 6F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.macTrackBar2.ForeColor = System.Drawing.Color.Black;
            this.macTrackBar2.IndentHeight = 20;
            this.macTrackBar2.Location = new System.Drawing.Point(242, -11);
            this.macTrackBar2.Maximum = 50;
            this.macTrackBar2.Minimum = 0;
            this.macTrackBar2.Name = "macTrackBar2";
            this.macTrackBar2.Size = new System.Drawing.Size(664, 92);
            this.macTrackBar2.SlidebarStyle = LANVARIO.Windows.MACUI.SlidebarStyle.SingleYear;
            this.macTrackBar2.SlideYear = 0;
            this.macTrackBar2.TabIndex = 8;
            this.macTrackBar2.TickColor = System.Drawing.SystemColors.ControlText;
            this.macTrackBar2.TickHeight = 4;
            this.macTrackBar2.TrackerColor = System.Drawing.Color.Chartreuse;
            this.macTrackBar2.TrackerSize = new System.Drawing.Size(32, 32);
            this.macTrackBar2.TrackLineColor = System.Drawing.Color.Gainsboro;
            this.macTrackBar2.TrackLineHeight = 15;
            this.macTrackBar2.TrackLineValue = null;
            this.macTrackBar2.Value = 0;
            this.macTrackBar2.MouseUp += new System.Windows.Forms.MouseEventHandler(this.macTrackBar2_MouseUp);
            // 
            // PMMTimeScaleMap
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.macTrackBar2);
            this.Controls.Add(this.lnkPrintExport);
            this.Controls.Add(this.cmbAnalysisField);
            this.Controls.Add(this.lblAnalysisField);
            this.Name = "PMMTimeScaleMap";
            this.Size = new System.Drawing.Size(964, 125);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label lblAnalysisField;
        private System.Windows.Forms.ComboBox cmbAnalysisField;
        private System.Windows.Forms.LinkLabel lnkPrintExport;
        private LANVARIO.Windows.MACUI.MACTrackBar macTrackBar2;
    }
}

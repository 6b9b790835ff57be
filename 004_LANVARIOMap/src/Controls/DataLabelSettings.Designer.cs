namespace LANVARIO.Map.Controls
{
    partial class DataLabelSettings
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.GroupBox groupBox1;

        private System.Windows.Forms.Label lblCurrentDisplay;

        private MapInfo.Windows.Controls.StyleSample lblCurrentDisplayStyle;

        private System.Windows.Forms.LinkLabel linkLabelChangeDisplaySettings;

        private System.Windows.Forms.CheckBox checkBoxDisplayValuesOnly;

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
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.lblCurrentDisplay = new System.Windows.Forms.Label();
            this.lblCurrentDisplayStyle = new MapInfo.Windows.Controls.StyleSample();
            this.linkLabelChangeDisplaySettings = new System.Windows.Forms.LinkLabel();
            this.checkBoxDisplayValuesOnly = new System.Windows.Forms.CheckBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.lblCurrentDisplay);
            this.groupBox1.Controls.Add(this.lblCurrentDisplayStyle);
            this.groupBox1.Controls.Add(this.linkLabelChangeDisplaySettings);
            this.groupBox1.Controls.Add(this.checkBoxDisplayValuesOnly);
            this.groupBox1.Location = new System.Drawing.Point(3, 3);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(293, 110);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Data Labels";
            // 
            // lblCurrentDisplay
            // 
            this.lblCurrentDisplay.AutoSize = true;
            this.lblCurrentDisplay.Location = new System.Drawing.Point(11, 31);
            this.lblCurrentDisplay.Name = "lblCurrentDisplay";
            this.lblCurrentDisplay.Size = new System.Drawing.Size(83, 13);
            this.lblCurrentDisplay.TabIndex = 0;
            this.lblCurrentDisplay.Text = "Current Display:";
            // 
            // lblCurrentDisplayStyle
            // 
            this.lblCurrentDisplayStyle.Location = new System.Drawing.Point(99, 24);
            this.lblCurrentDisplayStyle.Name = "lblCurrentDisplayStyle";
            this.lblCurrentDisplayStyle.Size = new System.Drawing.Size(20, 30);
            this.lblCurrentDisplayStyle.TabIndex = 1;
            // 
            // linkLabelChangeDisplaySettings
            // 
            this.linkLabelChangeDisplaySettings.AutoSize = true;
            this.linkLabelChangeDisplaySettings.Location = new System.Drawing.Point(129, 31);
            this.linkLabelChangeDisplaySettings.Name = "linkLabelChangeDisplaySettings";
            this.linkLabelChangeDisplaySettings.Size = new System.Drawing.Size(122, 13);
            this.linkLabelChangeDisplaySettings.TabIndex = 2;
            this.linkLabelChangeDisplaySettings.TabStop = true;
            this.linkLabelChangeDisplaySettings.Text = "Change Display Settings";
            this.linkLabelChangeDisplaySettings.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelChangeDisplaySettings_LinkClicked);
            // 
            // checkBoxDisplayValuesOnly
            // 
            this.checkBoxDisplayValuesOnly.AutoSize = true;
            this.checkBoxDisplayValuesOnly.Location = new System.Drawing.Point(14, 72);
            this.checkBoxDisplayValuesOnly.Name = "checkBoxDisplayValuesOnly";
            this.checkBoxDisplayValuesOnly.Size = new System.Drawing.Size(119, 17);
            this.checkBoxDisplayValuesOnly.TabIndex = 3;
            this.checkBoxDisplayValuesOnly.Text = "Display Values Only";
            this.checkBoxDisplayValuesOnly.UseVisualStyleBackColor = true;
            // 
            // DataLabelSettings
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox1);
            this.Name = "DataLabelSettings";
            this.Size = new System.Drawing.Size(299, 364);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}

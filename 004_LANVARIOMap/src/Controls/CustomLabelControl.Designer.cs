namespace LANVARIO.Map.Controls
{
    partial class CustomLabelControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// The check box display values only
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxDisplayValuesOnly;

        /// <summary>
        /// LinkLabel ChangeDisplaySettings
        /// </summary>
        private System.Windows.Forms.LinkLabel linkLabelChangeDisplaySettings;

        /// <summary>
        /// Label Current Dispaly
        /// </summary>
        private System.Windows.Forms.Label lblCurrentDispaly;

        /// <summary>
        /// The combo box custom label3
        /// </summary>
        private System.Windows.Forms.Label comboBoxCustomLabel3;

        /// <summary>
        /// The combo box custom label2
        /// </summary>
        private System.Windows.Forms.Label comboBoxCustomLabel2;

        /// <summary>
        /// The combo box custom label1
        /// </summary>
        private System.Windows.Forms.Label comboBoxCustomLabel1;

        /// <summary>
        /// The check box custom label1
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxCustomLabel1;

        /// <summary>
        /// The check box custom label2
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxCustomLabel2;

        /// <summary>
        /// The check box custom label3
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxCustomLabel3;

        /// <summary>
        /// The lbl Current Dispalys tyle
        /// </summary>
        public MapInfo.Windows.Controls.StyleSample lblCurrentDispalyStyle;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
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
            this.checkBoxDisplayValuesOnly = new System.Windows.Forms.CheckBox();
            this.linkLabelChangeDisplaySettings = new System.Windows.Forms.LinkLabel();
            this.lblCurrentDispalyStyle = new MapInfo.Windows.Controls.StyleSample();
            this.lblCurrentDispaly = new System.Windows.Forms.Label();
            this.comboBoxCustomLabel3 = new System.Windows.Forms.Label();
            this.comboBoxCustomLabel2 = new System.Windows.Forms.Label();
            this.comboBoxCustomLabel1 = new System.Windows.Forms.Label();
            this.checkBoxCustomLabel1 = new System.Windows.Forms.CheckBox();
            this.checkBoxCustomLabel2 = new System.Windows.Forms.CheckBox();
            this.checkBoxCustomLabel3 = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // checkBoxDisplayValuesOnly
            // 
            this.checkBoxDisplayValuesOnly.AutoSize = true;
            this.checkBoxDisplayValuesOnly.Checked = true;
            this.checkBoxDisplayValuesOnly.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxDisplayValuesOnly.Location = new System.Drawing.Point(11, 183);
            this.checkBoxDisplayValuesOnly.Name = "checkBoxDisplayValuesOnly";
            this.checkBoxDisplayValuesOnly.Size = new System.Drawing.Size(119, 17);
            this.checkBoxDisplayValuesOnly.TabIndex = 16;
            this.checkBoxDisplayValuesOnly.Text = "Display Values Only";
            this.checkBoxDisplayValuesOnly.UseVisualStyleBackColor = true;
            // 
            // linkLabelChangeDisplaySettings
            // 
            this.linkLabelChangeDisplaySettings.AutoSize = true;
            this.linkLabelChangeDisplaySettings.Location = new System.Drawing.Point(129, 139);
            this.linkLabelChangeDisplaySettings.Name = "linkLabelChangeDisplaySettings";
            this.linkLabelChangeDisplaySettings.Size = new System.Drawing.Size(122, 13);
            this.linkLabelChangeDisplaySettings.TabIndex = 15;
            this.linkLabelChangeDisplaySettings.TabStop = true;
            this.linkLabelChangeDisplaySettings.Text = "Change Display Settings";
            // 
            // lblCurrentDispalyStyle
            // 
            this.lblCurrentDispalyStyle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCurrentDispalyStyle.IgnoreLostFocusEvent = false;
            this.lblCurrentDispalyStyle.Location = new System.Drawing.Point(99, 139);
            this.lblCurrentDispalyStyle.Name = "lblCurrentDispalyStyle";
            this.lblCurrentDispalyStyle.Size = new System.Drawing.Size(22, 13);
            this.lblCurrentDispalyStyle.TabIndex = 7;
            this.lblCurrentDispalyStyle.Text = "Aa";
            // 
            // lblCurrentDispaly
            // 
            this.lblCurrentDispaly.AutoSize = true;
            this.lblCurrentDispaly.Location = new System.Drawing.Point(10, 139);
            this.lblCurrentDispaly.Name = "lblCurrentDispaly";
            this.lblCurrentDispaly.Size = new System.Drawing.Size(84, 13);
            this.lblCurrentDispaly.TabIndex = 10;
            this.lblCurrentDispaly.Text = "Current Display: ";
            // 
            // comboBoxCustomLabel3
            // 
            this.comboBoxCustomLabel3.Location = new System.Drawing.Point(118, 68);
            this.comboBoxCustomLabel3.Name = "comboBoxCustomLabel3";
            this.comboBoxCustomLabel3.Size = new System.Drawing.Size(312, 21);
            this.comboBoxCustomLabel3.TabIndex = 14;
            // 
            // comboBoxCustomLabel2
            // 
            this.comboBoxCustomLabel2.Location = new System.Drawing.Point(118, 42);
            this.comboBoxCustomLabel2.Name = "comboBoxCustomLabel2";
            this.comboBoxCustomLabel2.Size = new System.Drawing.Size(312, 21);
            this.comboBoxCustomLabel2.TabIndex = 12;
            // 
            // comboBoxCustomLabel1
            // 
            this.comboBoxCustomLabel1.Location = new System.Drawing.Point(118, 17);
            this.comboBoxCustomLabel1.Name = "comboBoxCustomLabel1";
            this.comboBoxCustomLabel1.Size = new System.Drawing.Size(312, 21);
            this.comboBoxCustomLabel1.TabIndex = 8;
            // 
            // checkBoxCustomLabel1
            // 
            this.checkBoxCustomLabel1.AutoSize = true;
            this.checkBoxCustomLabel1.Location = new System.Drawing.Point(10, 16);
            this.checkBoxCustomLabel1.Name = "checkBoxCustomLabel1";
            this.checkBoxCustomLabel1.Size = new System.Drawing.Size(102, 21);
            this.checkBoxCustomLabel1.TabIndex = 9;
            this.checkBoxCustomLabel1.Text = "Custom Label1 :";
            this.checkBoxCustomLabel1.UseVisualStyleBackColor = true;
            // 
            // checkBoxCustomLabel2
            // 
            this.checkBoxCustomLabel2.AutoSize = true;
            this.checkBoxCustomLabel2.Location = new System.Drawing.Point(10, 41);
            this.checkBoxCustomLabel2.Name = "checkBoxCustomLabel2";
            this.checkBoxCustomLabel2.Size = new System.Drawing.Size(102, 21);
            this.checkBoxCustomLabel2.TabIndex = 11;
            this.checkBoxCustomLabel2.Text = "Custom Label2 :";
            this.checkBoxCustomLabel2.UseVisualStyleBackColor = true;
            // 
            // checkBoxCustomLabel3
            // 
            this.checkBoxCustomLabel3.AutoSize = true;
            this.checkBoxCustomLabel3.Location = new System.Drawing.Point(10, 67);
            this.checkBoxCustomLabel3.Name = "checkBoxCustomLabel3";
            this.checkBoxCustomLabel3.Size = new System.Drawing.Size(102, 21);
            this.checkBoxCustomLabel3.TabIndex = 13;
            this.checkBoxCustomLabel3.Text = "Custom Label3 :";
            this.checkBoxCustomLabel3.UseVisualStyleBackColor = true;
            // 
            // CustomLabelControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.checkBoxDisplayValuesOnly);
            this.Controls.Add(this.linkLabelChangeDisplaySettings);
            this.Controls.Add(this.lblCurrentDispaly);
            this.Controls.Add(this.comboBoxCustomLabel3);
            this.Controls.Add(this.comboBoxCustomLabel2);
            this.Controls.Add(this.comboBoxCustomLabel1);
            this.Controls.Add(this.checkBoxCustomLabel1);
            this.Controls.Add(this.checkBoxCustomLabel2);
            this.Controls.Add(this.checkBoxCustomLabel3);
            this.Controls.Add(this.lblCurrentDispalyStyle);
            this.Name = "CustomLabelControl";
            this.Size = new System.Drawing.Size(451, 225);
            this.Load += new System.EventHandler(this.CustomLabelControl_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}

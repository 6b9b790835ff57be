namespace LANVARIO.Map.Controls
{
    partial class ModifyDotDensityThemeDlg
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose( bool disposing )
        {
            if( disposing && (components != null) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.modifyThemeLegendControl = new MapInfo.Windows.Controls.ModifyThemeLegendControl();
            this.buttonApply = new MapInfo.Windows.Controls.Button();
            this.buttonAccept = new MapInfo.Windows.Controls.Button();
            this.tabPageLegend = new System.Windows.Forms.TabPage();
            this.checkUseCustomRangeLabels = new System.Windows.Forms.CheckBox();
            this.modifyDotDensityThemeControl = new LANVARIO.Map.Controls.ModifyDotDensityThemeControl();
            this.legendControlPreview = new MapInfo.Windows.Controls.LegendControl();
            this.tabControlModifyTheme = new MapInfo.Windows.Controls.TabControl();
            this.tabPageSettings = new System.Windows.Forms.TabPage();
            this.numericUpDownMaxDots = new System.Windows.Forms.NumericUpDown();
            this.lblMaxChangeDots = new System.Windows.Forms.Label();
            this.buttonCancel = new MapInfo.Windows.Controls.Button();
            this.tabPageLegend.SuspendLayout();
            this.tabControlModifyTheme.SuspendLayout();
            this.tabPageSettings.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownMaxDots)).BeginInit();
            this.SuspendLayout();
            // 
            // modifyThemeLegendControl
            // 
            this.modifyThemeLegendControl.Location = new System.Drawing.Point(4, 4);
            this.modifyThemeLegendControl.Name = "modifyThemeLegendControl";
            this.modifyThemeLegendControl.Size = new System.Drawing.Size(548, 544);
            this.modifyThemeLegendControl.TabIndex = 0;
            // 
            // buttonApply
            // 
            this.buttonApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonApply.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.buttonApply.Location = new System.Drawing.Point(9, 510);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(76, 24);
            this.buttonApply.TabIndex = 10;
            this.buttonApply.Text = "Apply";
            this.buttonApply.Visible = false;
            // 
            // buttonAccept
            // 
            this.buttonAccept.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonAccept.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.buttonAccept.Location = new System.Drawing.Point(424, 510);
            this.buttonAccept.Name = "buttonAccept";
            this.buttonAccept.Size = new System.Drawing.Size(76, 24);
            this.buttonAccept.TabIndex = 7;
            this.buttonAccept.Text = "OK";
            this.buttonAccept.Click += new System.EventHandler(this.buttonAccept_Click);
            // 
            // tabPageLegend
            // 
            this.tabPageLegend.Controls.Add(this.checkUseCustomRangeLabels);
            this.tabPageLegend.Controls.Add(this.modifyThemeLegendControl);
            this.tabPageLegend.Location = new System.Drawing.Point(4, 22);
            this.tabPageLegend.Name = "tabPageLegend";
            this.tabPageLegend.Size = new System.Drawing.Size(300, 458);
            this.tabPageLegend.TabIndex = 1;
            this.tabPageLegend.Text = "Legend";
            // 
            // checkUseCustomRangeLabels
            // 
            this.checkUseCustomRangeLabels.AutoSize = true;
            this.checkUseCustomRangeLabels.Location = new System.Drawing.Point(110, 387);
            this.checkUseCustomRangeLabels.Name = "checkUseCustomRangeLabels";
            this.checkUseCustomRangeLabels.Size = new System.Drawing.Size(171, 17);
            this.checkUseCustomRangeLabels.TabIndex = 1;
            this.checkUseCustomRangeLabels.Text = "Use Customized Range Labels";
            this.checkUseCustomRangeLabels.UseVisualStyleBackColor = true;
            this.checkUseCustomRangeLabels.Visible = false;
            // 
            // modifyDotDensityThemeControl
            // 
            this.modifyDotDensityThemeControl.Location = new System.Drawing.Point(4, 4);
            this.modifyDotDensityThemeControl.Name = "modifyDotDensityThemeControl";
            this.modifyDotDensityThemeControl.Size = new System.Drawing.Size(260, 300);
            this.modifyDotDensityThemeControl.TabIndex = 0;
            // 
            // legendControlPreview
            // 
            this.legendControlPreview.AutoScroll = true;
            this.legendControlPreview.BackColor = System.Drawing.Color.White;
            this.legendControlPreview.Location = new System.Drawing.Point(318, 25);
            this.legendControlPreview.Name = "legendControlPreview";
            this.legendControlPreview.Size = new System.Drawing.Size(268, 460);
            this.legendControlPreview.TabIndex = 12;
            this.legendControlPreview.Text = "legendControlPreview";
            // 
            // tabControlModifyTheme
            // 
            this.tabControlModifyTheme.Controls.Add(this.tabPageSettings);
            this.tabControlModifyTheme.Controls.Add(this.tabPageLegend);
            this.tabControlModifyTheme.ItemSize = new System.Drawing.Size(50, 18);
            this.tabControlModifyTheme.Location = new System.Drawing.Point(5, 5);
            this.tabControlModifyTheme.Name = "tabControlModifyTheme";
            this.tabControlModifyTheme.SelectedIndex = 0;
            this.tabControlModifyTheme.Size = new System.Drawing.Size(308, 484);
            this.tabControlModifyTheme.TabIndex = 9;
            this.tabControlModifyTheme.SelectedIndexChanged += new System.EventHandler(this.tabControlModifyTheme_SelectedIndexChanged);
            // 
            // tabPageSettings
            // 
            this.tabPageSettings.Controls.Add(this.numericUpDownMaxDots);
            this.tabPageSettings.Controls.Add(this.lblMaxChangeDots);
            this.tabPageSettings.Controls.Add(this.modifyDotDensityThemeControl);
            this.tabPageSettings.Location = new System.Drawing.Point(4, 22);
            this.tabPageSettings.Name = "tabPageSettings";
            this.tabPageSettings.Size = new System.Drawing.Size(300, 458);
            this.tabPageSettings.TabIndex = 0;
            this.tabPageSettings.Text = "Settings";
            // 
            // numericUpDownMaxDots
            // 
            this.numericUpDownMaxDots.Location = new System.Drawing.Point(144, 285);
            this.numericUpDownMaxDots.Maximum = new decimal(new int[] {
            999,
            0,
            0,
            0});
            this.numericUpDownMaxDots.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownMaxDots.Name = "numericUpDownMaxDots";
            this.numericUpDownMaxDots.Size = new System.Drawing.Size(105, 20);
            this.numericUpDownMaxDots.TabIndex = 16;
            this.numericUpDownMaxDots.Value = new decimal(new int[] {
            50,
            0,
            0,
            0});
            this.numericUpDownMaxDots.ValueChanged += new System.EventHandler(this.numericUpDownMaxDots_ValueChanged);
            this.numericUpDownMaxDots.LostFocus += new System.EventHandler(this.numericUpDownMaxDots_LostFocus);
            // 
            // lblMaxChangeDots
            // 
            this.lblMaxChangeDots.AutoSize = true;
            this.lblMaxChangeDots.Location = new System.Drawing.Point(3, 287);
            this.lblMaxChangeDots.Name = "lblMaxChangeDots";
            this.lblMaxChangeDots.Size = new System.Drawing.Size(137, 13);
            this.lblMaxChangeDots.TabIndex = 13;
            this.lblMaxChangeDots.Text = "Maximum # of Dots (1-999):";
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.buttonCancel.Location = new System.Drawing.Point(506, 510);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(76, 24);
            this.buttonCancel.TabIndex = 8;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // ModifyDotDensityThemeDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(594, 546);
            this.Controls.Add(this.legendControlPreview);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.buttonAccept);
            this.Controls.Add(this.tabControlModifyTheme);
            this.Controls.Add(this.buttonCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "ModifyDotDensityThemeDlg";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Modify Dot Density Theme";
            this.tabPageLegend.ResumeLayout(false);
            this.tabPageLegend.PerformLayout();
            this.tabControlModifyTheme.ResumeLayout(false);
            this.tabPageSettings.ResumeLayout(false);
            this.tabPageSettings.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownMaxDots)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
        private MapInfo.Windows.Controls.ModifyThemeLegendControl modifyThemeLegendControl;
        private MapInfo.Windows.Controls.Button buttonApply;
        private MapInfo.Windows.Controls.Button buttonAccept;
        private System.Windows.Forms.TabPage tabPageLegend;
        private MapInfo.Windows.Controls.LegendControl legendControlPreview;
        private ModifyDotDensityThemeControl modifyDotDensityThemeControl;
        private MapInfo.Windows.Controls.TabControl tabControlModifyTheme;
        private System.Windows.Forms.TabPage tabPageSettings;
        private MapInfo.Windows.Controls.Button buttonCancel;
        private System.Windows.Forms.NumericUpDown numericUpDownMaxDots;
        private System.Windows.Forms.Label lblMaxChangeDots;
        private System.Windows.Forms.CheckBox checkUseCustomRangeLabels;

    }
}

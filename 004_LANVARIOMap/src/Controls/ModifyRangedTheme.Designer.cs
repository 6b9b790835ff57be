namespace LANVARIO.Map.Controls
{
    partial class ModifyRangedTheme
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private MapInfo.Windows.Controls.TabControl tabControlModifyTheme;

        private System.Windows.Forms.TabPage tabPageRanges;

        private System.Windows.Forms.TabPage tabPageLegend;

        private System.Windows.Forms.Label lblDistribution;

        private System.Windows.Forms.Label lblDistributionValue;

        private System.Windows.Forms.Label lblRangeCount;

        /// <summary>
        /// The number of ranges
        /// </summary>
        public System.Windows.Forms.NumericUpDown numericUpDownRangeCount;

        /// <summary>
        /// Whether ranges without features are kept
        /// </summary>
        public System.Windows.Forms.CheckBox chkAllowEmptyRange;

        private System.Windows.Forms.CheckBox chkRoundBy;

        private System.Windows.Forms.NumericUpDown numericUpDownRoundBy;

        private MapInfo.Windows.Controls.ModifyThemeLegendControl modifyThemeLegendControl;

        private System.Windows.Forms.CheckBox checkUseCustomRangeLabels;

        private MapInfo.Windows.Controls.LegendControl legendControlPreview;

        private MapInfo.Windows.Controls.Button buttonAccept;

        private MapInfo.Windows.Controls.Button buttonCancel;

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
            this.tabControlModifyTheme = new MapInfo.Windows.Controls.TabControl();
            this.tabPageRanges = new System.Windows.Forms.TabPage();
            this.lblDistribution = new System.Windows.Forms.Label();
            this.lblDistributionValue = new System.Windows.Forms.Label();
            this.lblRangeCount = new System.Windows.Forms.Label();
            this.numericUpDownRangeCount = new System.Windows.Forms.NumericUpDown();
            this.chkAllowEmptyRange = new System.Windows.Forms.CheckBox();
            this.chkRoundBy = new System.Windows.Forms.CheckBox();
            this.numericUpDownRoundBy = new System.Windows.Forms.NumericUpDown();
            this.tabPageLegend = new System.Windows.Forms.TabPage();
            this.modifyThemeLegendControl = new MapInfo.Windows.Controls.ModifyThemeLegendControl();
            this.checkUseCustomRangeLabels = new System.Windows.Forms.CheckBox();
            this.legendControlPreview = new MapInfo.Windows.Controls.LegendControl();
            this.buttonAccept = new MapInfo.Windows.Controls.Button();
            this.buttonCancel = new MapInfo.Windows.Controls.Button();
            this.tabControlModifyTheme.SuspendLayout();
            this.tabPageRanges.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRangeCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRoundBy)).BeginInit();
            this.tabPageLegend.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControlModifyTheme
            // 
            this.tabControlModifyTheme.Controls.Add(this.tabPageRanges);
            this.tabControlModifyTheme.Controls.Add(this.tabPageLegend);
            this.tabControlModifyTheme.Location = new System.Drawing.Point(5, 5);
            this.tabControlModifyTheme.Name = "tabControlModifyTheme";
            this.tabControlModifyTheme.SelectedIndex = 0;
            this.tabControlModifyTheme.Size = new System.Drawing.Size(308, 484);
            this.tabControlModifyTheme.TabIndex = 0;
            // 
            // tabPageRanges
            // 
            this.tabPageRanges.Controls.Add(this.lblDistribution);
            this.tabPageRanges.Controls.Add(this.lblDistributionValue);
            this.tabPageRanges.Controls.Add(this.lblRangeCount);
            this.tabPageRanges.Controls.Add(this.numericUpDownRangeCount);
            this.tabPageRanges.Controls.Add(this.chkAllowEmptyRange);
            this.tabPageRanges.Controls.Add(this.chkRoundBy);
            this.tabPageRanges.Controls.Add(this.numericUpDownRoundBy);
            this.tabPageRanges.Location = new System.Drawing.Point(4, 22);
            this.tabPageRanges.Name = "tabPageRanges";
            this.tabPageRanges.Size = new System.Drawing.Size(300, 458);
            this.tabPageRanges.TabIndex = 0;
            this.tabPageRanges.Text = "Ranges";
            // 
            // lblDistribution
            // 
            this.lblDistribution.AutoSize = true;
            this.lblDistribution.Location = new System.Drawing.Point(10, 15);
            this.lblDistribution.Name = "lblDistribution";
            this.lblDistribution.Size = new System.Drawing.Size(46, 13);
            this.lblDistribution.TabIndex = 0;
            this.lblDistribution.Text = "Method:";
            // 
            // lblDistributionValue
            // 
            this.lblDistributionValue.AutoSize = true;
            this.lblDistributionValue.Location = new System.Drawing.Point(110, 15);
            this.lblDistributionValue.Name = "lblDistributionValue";
            this.lblDistributionValue.Size = new System.Drawing.Size(0, 13);
            this.lblDistributionValue.TabIndex = 1;
            // 
            // lblRangeCount
            // 
            this.lblRangeCount.AutoSize = true;
            this.lblRangeCount.Location = new System.Drawing.Point(10, 44);
            this.lblRangeCount.Name = "lblRangeCount";
            this.lblRangeCount.Size = new System.Drawing.Size(67, 13);
            this.lblRangeCount.TabIndex = 2;
            this.lblRangeCount.Text = "# of Ranges:";
            // 
            // numericUpDownRangeCount
            // 
            this.numericUpDownRangeCount.Location = new System.Drawing.Point(110, 42);
            this.numericUpDownRangeCount.Maximum = new decimal(new int[] {
            16,
            0,
            0,
            0});
            this.numericUpDownRangeCount.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownRangeCount.Name = "numericUpDownRangeCount";
            this.numericUpDownRangeCount.Size = new System.Drawing.Size(60, 20);
            this.numericUpDownRangeCount.TabIndex = 3;
            this.numericUpDownRangeCount.Value = new decimal(new int[] {
            4,
            0,
            0,
            0});
            // 
            // chkAllowEmptyRange
            // 
            this.chkAllowEmptyRange.AutoSize = true;
            this.chkAllowEmptyRange.Location = new System.Drawing.Point(13, 74);
            this.chkAllowEmptyRange.Name = "chkAllowEmptyRange";
            this.chkAllowEmptyRange.Size = new System.Drawing.Size(122, 17);
            this.chkAllowEmptyRange.TabIndex = 4;
            this.chkAllowEmptyRange.Text = "Allow Empty Ranges";
            this.chkAllowEmptyRange.UseVisualStyleBackColor = true;
            // 
            // chkRoundBy
            // 
            this.chkRoundBy.AutoSize = true;
            this.chkRoundBy.Location = new System.Drawing.Point(13, 104);
            this.chkRoundBy.Name = "chkRoundBy";
            this.chkRoundBy.Size = new System.Drawing.Size(71, 17);
            this.chkRoundBy.TabIndex = 5;
            this.chkRoundBy.Text = "Round by";
            this.chkRoundBy.UseVisualStyleBackColor = true;
            this.chkRoundBy.CheckedChanged += new System.EventHandler(this.chkRoundBy_CheckedChanged);
            // 
            // numericUpDownRoundBy
            // 
            this.numericUpDownRoundBy.DecimalPlaces = 2;
            this.numericUpDownRoundBy.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            this.numericUpDownRoundBy.Location = new System.Drawing.Point(110, 103);
            this.numericUpDownRoundBy.Maximum = new decimal(new int[] {
            1000000,
            0,
            0,
            0});
            this.numericUpDownRoundBy.Name = "numericUpDownRoundBy";
            this.numericUpDownRoundBy.Size = new System.Drawing.Size(80, 20);
            this.numericUpDownRoundBy.TabIndex = 6;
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
            // modifyThemeLegendControl
            // 
            this.modifyThemeLegendControl.Location = new System.Drawing.Point(4, 4);
            this.modifyThemeLegendControl.Name = "modifyThemeLegendControl";
            this.modifyThemeLegendControl.Size = new System.Drawing.Size(292, 400);
            this.modifyThemeLegendControl.TabIndex = 0;
            // 
            // checkUseCustomRangeLabels
            // 
            this.checkUseCustomRangeLabels.AutoSize = true;
            this.checkUseCustomRangeLabels.Location = new System.Drawing.Point(8, 410);
            this.checkUseCustomRangeLabels.Name = "checkUseCustomRangeLabels";
            this.checkUseCustomRangeLabels.Size = new System.Drawing.Size(171, 17);
            this.checkUseCustomRangeLabels.TabIndex = 1;
            this.checkUseCustomRangeLabels.Text = "Use Customized Range Labels";
            this.checkUseCustomRangeLabels.UseVisualStyleBackColor = true;
            // 
            // legendControlPreview
            // 
            this.legendControlPreview.AutoScroll = true;
            this.legendControlPreview.BackColor = System.Drawing.Color.White;
            this.legendControlPreview.Location = new System.Drawing.Point(318, 25);
            this.legendControlPreview.Name = "legendControlPreview";
            this.legendControlPreview.Size = new System.Drawing.Size(268, 460);
            this.legendControlPreview.TabIndex = 1;
            // 
            // buttonAccept
            // 
            this.buttonAccept.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonAccept.Location = new System.Drawing.Point(424, 497);
            this.buttonAccept.Name = "buttonAccept";
            this.buttonAccept.Size = new System.Drawing.Size(76, 24);
            this.buttonAccept.TabIndex = 2;
            this.buttonAccept.Text = "OK";
            this.buttonAccept.Click += new System.EventHandler(this.buttonAccept_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonCancel.Location = new System.Drawing.Point(510, 497);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(76, 24);
            this.buttonCancel.TabIndex = 3;
            this.buttonCancel.Text = "Cancel";
            // 
            // ModifyRangedTheme
            // 
            this.AcceptButton = this.buttonAccept;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(594, 531);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonAccept);
            this.Controls.Add(this.legendControlPreview);
            this.Controls.Add(this.tabControlModifyTheme);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ModifyRangedTheme";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Modify Thematic Shading";
            this.tabControlModifyTheme.ResumeLayout(false);
            this.tabPageRanges.ResumeLayout(false);
            this.tabPageRanges.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRangeCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRoundBy)).EndInit();
            this.tabPageLegend.ResumeLayout(false);
            this.tabPageLegend.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}

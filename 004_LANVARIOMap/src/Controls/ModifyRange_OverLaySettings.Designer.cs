namespace LANVARIO.Map.Controls
{
    partial class ModifyRange_OverLaySettings
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.GroupBox groupBoxRanges;

        private System.Windows.Forms.Label lblMethod;

        private System.Windows.Forms.ComboBox cmbDistributionMethod;

        private System.Windows.Forms.Label lblRangeCount;

        private System.Windows.Forms.NumericUpDown numericUpDownRangeCount;

        private System.Windows.Forms.CheckBox chkAllowEmptyRange;

        private System.Windows.Forms.CheckBox chkRoundBy;

        private System.Windows.Forms.NumericUpDown numericUpDownRoundBy;

        private System.Windows.Forms.Button btnOk;

        private System.Windows.Forms.Button btnCancel;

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
            this.groupBoxRanges = new System.Windows.Forms.GroupBox();
            this.lblMethod = new System.Windows.Forms.Label();
            this.cmbDistributionMethod = new System.Windows.Forms.ComboBox();
            this.lblRangeCount = new System.Windows.Forms.Label();
            this.numericUpDownRangeCount = new System.Windows.Forms.NumericUpDown();
            this.chkAllowEmptyRange = new System.Windows.Forms.CheckBox();
            this.chkRoundBy = new System.Windows.Forms.CheckBox();
            this.numericUpDownRoundBy = new System.Windows.Forms.NumericUpDown();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.groupBoxRanges.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRangeCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRoundBy)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBoxRanges
            // 
            this.groupBoxRanges.Controls.Add(this.lblMethod);
            this.groupBoxRanges.Controls.Add(this.cmbDistributionMethod);
            this.groupBoxRanges.Controls.Add(this.lblRangeCount);
            this.groupBoxRanges.Controls.Add(this.numericUpDownRangeCount);
            this.groupBoxRanges.Controls.Add(this.chkAllowEmptyRange);
            this.groupBoxRanges.Controls.Add(this.chkRoundBy);
            this.groupBoxRanges.Controls.Add(this.numericUpDownRoundBy);
            this.groupBoxRanges.Location = new System.Drawing.Point(12, 12);
            this.groupBoxRanges.Name = "groupBoxRanges";
            this.groupBoxRanges.Size = new System.Drawing.Size(290, 150);
            this.groupBoxRanges.TabIndex = 0;
            this.groupBoxRanges.TabStop = false;
            this.groupBoxRanges.Text = "Ranges";
            // 
            // lblMethod
            // 
            this.lblMethod.AutoSize = true;
            this.lblMethod.Location = new System.Drawing.Point(10, 25);
            this.lblMethod.Name = "lblMethod";
            this.lblMethod.Size = new System.Drawing.Size(46, 13);
            this.lblMethod.TabIndex = 0;
            this.lblMethod.Text = "Method:";
            // 
            // cmbDistributionMethod
            // 
            this.cmbDistributionMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbDistributionMethod.FormattingEnabled = true;
            this.cmbDistributionMethod.Items.AddRange(new object[] {
            "Equal Ranges",
            "Equal Count",
            "Natural Break",
            "Standard Deviation",
            "Quantile",
            "Custom"});
            this.cmbDistributionMethod.Location = new System.Drawing.Point(110, 22);
            this.cmbDistributionMethod.Name = "cmbDistributionMethod";
            this.cmbDistributionMethod.Size = new System.Drawing.Size(165, 21);
            this.cmbDistributionMethod.TabIndex = 1;
            // 
            // lblRangeCount
            // 
            this.lblRangeCount.AutoSize = true;
            this.lblRangeCount.Location = new System.Drawing.Point(10, 54);
            this.lblRangeCount.Name = "lblRangeCount";
            this.lblRangeCount.Size = new System.Drawing.Size(67, 13);
            this.lblRangeCount.TabIndex = 2;
            this.lblRangeCount.Text = "# of Ranges:";
            // 
            // numericUpDownRangeCount
            // 
            this.numericUpDownRangeCount.Location = new System.Drawing.Point(110, 52);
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
            this.chkAllowEmptyRange.Location = new System.Drawing.Point(13, 84);
            this.chkAllowEmptyRange.Name = "chkAllowEmptyRange";
            this.chkAllowEmptyRange.Size = new System.Drawing.Size(122, 17);
            this.chkAllowEmptyRange.TabIndex = 4;
            this.chkAllowEmptyRange.Text = "Allow Empty Ranges";
            this.chkAllowEmptyRange.UseVisualStyleBackColor = true;
            // 
            // chkRoundBy
            // 
            this.chkRoundBy.AutoSize = true;
            this.chkRoundBy.Location = new System.Drawing.Point(13, 114);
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
            this.numericUpDownRoundBy.Location = new System.Drawing.Point(110, 113);
            this.numericUpDownRoundBy.Maximum = new decimal(new int[] {
            1000000,
            0,
            0,
            0});
            this.numericUpDownRoundBy.Name = "numericUpDownRoundBy";
            this.numericUpDownRoundBy.Size = new System.Drawing.Size(80, 20);
            this.numericUpDownRoundBy.TabIndex = 6;
            // 
            // btnOk
            // 
            this.btnOk.Location = new System.Drawing.Point(146, 172);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 1;
            this.btnOk.Text = "OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(227, 172);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // ModifyRange_OverLaySettings
            // 
            this.AcceptButton = this.btnOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(314, 207);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.groupBoxRanges);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ModifyRange_OverLaySettings";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Display Settings";
            this.groupBoxRanges.ResumeLayout(false);
            this.groupBoxRanges.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRangeCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRoundBy)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}

namespace LANVARIO.Map.Controls
{
    partial class BranchMappingWizard
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Label lblDataSource;

        private System.Windows.Forms.ComboBox cmbDataSource;

        private System.Windows.Forms.GroupBox grpLocation;

        private System.Windows.Forms.RadioButton rbAllBranches;

        private System.Windows.Forms.RadioButton rbAssessmentArea;

        private System.Windows.Forms.RadioButton rbCustomArea;

        private System.Windows.Forms.GroupBox grpDeposit;

        private System.Windows.Forms.ComboBox cmbDepositOperator;

        private System.Windows.Forms.TextBox txtLeftAmount;

        private System.Windows.Forms.Label lblAnd;

        private System.Windows.Forms.TextBox txtRightAmount;

        private System.Windows.Forms.GroupBox grpInstitutions;

        private System.Windows.Forms.ComboBox cmbInstituteType;

        private System.Windows.Forms.RadioButton rbAllInstitutions;

        private System.Windows.Forms.RadioButton rbSpecificInstitutions;

        private System.Windows.Forms.LinkLabel linkSelectInstitutions;

        private LANVARIO.Map.View.TreeViewPopup treeInstitutions;

        private System.Windows.Forms.Button btnNext;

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
            this.lblDataSource = new System.Windows.Forms.Label();
            this.cmbDataSource = new System.Windows.Forms.ComboBox();
            this.grpLocation = new System.Windows.Forms.GroupBox();
            this.rbAllBranches = new System.Windows.Forms.RadioButton();
            this.rbAssessmentArea = new System.Windows.Forms.RadioButton();
            this.rbCustomArea = new System.Windows.Forms.RadioButton();
            this.grpDeposit = new System.Windows.Forms.GroupBox();
            this.cmbDepositOperator = new System.Windows.Forms.ComboBox();
            this.txtLeftAmount = new System.Windows.Forms.TextBox();
            this.lblAnd = new System.Windows.Forms.Label();
            this.txtRightAmount = new System.Windows.Forms.TextBox();
            this.grpInstitutions = new System.Windows.Forms.GroupBox();
            this.cmbInstituteType = new System.Windows.Forms.ComboBox();
            this.rbAllInstitutions = new System.Windows.Forms.RadioButton();
            this.rbSpecificInstitutions = new System.Windows.Forms.RadioButton();
            this.linkSelectInstitutions = new System.Windows.Forms.LinkLabel();
            this.treeInstitutions = new LANVARIO.Map.View.TreeViewPopup();
            this.btnNext = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.grpLocation.SuspendLayout();
            this.grpDeposit.SuspendLayout();
            this.grpInstitutions.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblDataSource
            // 
            this.lblDataSource.AutoSize = true;
            this.lblDataSource.Location = new System.Drawing.Point(12, 15);
            this.lblDataSource.Name = "lblDataSource";
            this.lblDataSource.Size = new System.Drawing.Size(70, 13);
            this.lblDataSource.TabIndex = 0;
            this.lblDataSource.Text = "Data Source:";
            // 
            // cmbDataSource
            // 
            this.cmbDataSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbDataSource.FormattingEnabled = true;
            this.cmbDataSource.Location = new System.Drawing.Point(100, 12);
            this.cmbDataSource.Name = "cmbDataSource";
            this.cmbDataSource.Size = new System.Drawing.Size(300, 21);
            this.cmbDataSource.TabIndex = 1;
            this.cmbDataSource.SelectedIndexChanged += new System.EventHandler(this.cmbDataSource_SelectedIndexChanged);
            // 
            // grpLocation
            // 
            this.grpLocation.Controls.Add(this.rbAllBranches);
            this.grpLocation.Controls.Add(this.rbAssessmentArea);
            this.grpLocation.Controls.Add(this.rbCustomArea);
            this.grpLocation.Location = new System.Drawing.Point(12, 45);
            this.grpLocation.Name = "grpLocation";
            this.grpLocation.Size = new System.Drawing.Size(388, 92);
            this.grpLocation.TabIndex = 2;
            this.grpLocation.TabStop = false;
            this.grpLocation.Text = "Branch Location";
            // 
            // rbAllBranches
            // 
            this.rbAllBranches.AutoSize = true;
            this.rbAllBranches.Checked = true;
            this.rbAllBranches.Location = new System.Drawing.Point(12, 20);
            this.rbAllBranches.Name = "rbAllBranches";
            this.rbAllBranches.Size = new System.Drawing.Size(84, 17);
            this.rbAllBranches.TabIndex = 0;
            this.rbAllBranches.TabStop = true;
            this.rbAllBranches.Tag = "1";
            this.rbAllBranches.Text = "All Branches";
            this.rbAllBranches.UseVisualStyleBackColor = true;
            // 
            // rbAssessmentArea
            // 
            this.rbAssessmentArea.AutoSize = true;
            this.rbAssessmentArea.Location = new System.Drawing.Point(12, 42);
            this.rbAssessmentArea.Name = "rbAssessmentArea";
            this.rbAssessmentArea.Size = new System.Drawing.Size(175, 17);
            this.rbAssessmentArea.TabIndex = 1;
            this.rbAssessmentArea.Tag = "2";
            this.rbAssessmentArea.Text = "Branches in the Assessment Area";
            this.rbAssessmentArea.UseVisualStyleBackColor = true;
            // 
            // rbCustomArea
            // 
            this.rbCustomArea.AutoSize = true;
            this.rbCustomArea.Location = new System.Drawing.Point(12, 64);
            this.rbCustomArea.Name = "rbCustomArea";
            this.rbCustomArea.Size = new System.Drawing.Size(155, 17);
            this.rbCustomArea.TabIndex = 2;
            this.rbCustomArea.Tag = "4";
            this.rbCustomArea.Text = "Branches in the Custom Area";
            this.rbCustomArea.UseVisualStyleBackColor = true;
            // 
            // grpDeposit
            // 
            this.grpDeposit.Controls.Add(this.cmbDepositOperator);
            this.grpDeposit.Controls.Add(this.txtLeftAmount);
            this.grpDeposit.Controls.Add(this.lblAnd);
            this.grpDeposit.Controls.Add(this.txtRightAmount);
            this.grpDeposit.Location = new System.Drawing.Point(12, 143);
            this.grpDeposit.Name = "grpDeposit";
            this.grpDeposit.Size = new System.Drawing.Size(388, 52);
            this.grpDeposit.TabIndex = 3;
            this.grpDeposit.TabStop = false;
            this.grpDeposit.Text = "Branch Deposits";
            // 
            // cmbDepositOperator
            // 
            this.cmbDepositOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbDepositOperator.FormattingEnabled = true;
            this.cmbDepositOperator.Items.AddRange(new object[] {
            "All",
            "Between",
            "Greater than",
            "Less than"});
            this.cmbDepositOperator.Location = new System.Drawing.Point(12, 20);
            this.cmbDepositOperator.Name = "cmbDepositOperator";
            this.cmbDepositOperator.Size = new System.Drawing.Size(100, 21);
            this.cmbDepositOperator.TabIndex = 0;
            this.cmbDepositOperator.SelectedIndexChanged += new System.EventHandler(this.cmbDepositOperator_SelectedIndexChanged);
            // 
            // txtLeftAmount
            // 
            this.txtLeftAmount.Enabled = false;
            this.txtLeftAmount.Location = new System.Drawing.Point(122, 20);
            this.txtLeftAmount.Name = "txtLeftAmount";
            this.txtLeftAmount.Size = new System.Drawing.Size(100, 20);
            this.txtLeftAmount.TabIndex = 1;
            // 
            // lblAnd
            // 
            this.lblAnd.AutoSize = true;
            this.lblAnd.Location = new System.Drawing.Point(228, 23);
            this.lblAnd.Name = "lblAnd";
            this.lblAnd.Size = new System.Drawing.Size(25, 13);
            this.lblAnd.TabIndex = 2;
            this.lblAnd.Text = "and";
            // 
            // txtRightAmount
            // 
            this.txtRightAmount.Enabled = false;
            this.txtRightAmount.Location = new System.Drawing.Point(259, 20);
            this.txtRightAmount.Name = "txtRightAmount";
            this.txtRightAmount.Size = new System.Drawing.Size(100, 20);
            this.txtRightAmount.TabIndex = 3;
            // 
            // grpInstitutions
            // 
            this.grpInstitutions.Controls.Add(this.cmbInstituteType);
            this.grpInstitutions.Controls.Add(this.rbAllInstitutions);
            this.grpInstitutions.Controls.Add(this.rbSpecificInstitutions);
            this.grpInstitutions.Controls.Add(this.linkSelectInstitutions);
            this.grpInstitutions.Location = new System.Drawing.Point(12, 201);
            this.grpInstitutions.Name = "grpInstitutions";
            this.grpInstitutions.Size = new System.Drawing.Size(388, 76);
            this.grpInstitutions.TabIndex = 4;
            this.grpInstitutions.TabStop = false;
            this.grpInstitutions.Text = "Institutions";
            // 
            // cmbInstituteType
            // 
            this.cmbInstituteType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbInstituteType.FormattingEnabled = true;
            this.cmbInstituteType.Items.AddRange(new object[] {
            "Institutions",
            "Holding Companies"});
            this.cmbInstituteType.Location = new System.Drawing.Point(12, 20);
            this.cmbInstituteType.Name = "cmbInstituteType";
            this.cmbInstituteType.Size = new System.Drawing.Size(150, 21);
            this.cmbInstituteType.TabIndex = 0;
            // 
            // rbAllInstitutions
            // 
            this.rbAllInstitutions.AutoSize = true;
            this.rbAllInstitutions.Checked = true;
            this.rbAllInstitutions.Location = new System.Drawing.Point(12, 48);
            this.rbAllInstitutions.Name = "rbAllInstitutions";
            this.rbAllInstitutions.Size = new System.Drawing.Size(36, 17);
            this.rbAllInstitutions.TabIndex = 1;
            this.rbAllInstitutions.TabStop = true;
            this.rbAllInstitutions.Text = "All";
            this.rbAllInstitutions.UseVisualStyleBackColor = true;
            // 
            // rbSpecificInstitutions
            // 
            this.rbSpecificInstitutions.AutoSize = true;
            this.rbSpecificInstitutions.Location = new System.Drawing.Point(70, 48);
            this.rbSpecificInstitutions.Name = "rbSpecificInstitutions";
            this.rbSpecificInstitutions.Size = new System.Drawing.Size(66, 17);
            this.rbSpecificInstitutions.TabIndex = 2;
            this.rbSpecificInstitutions.Text = "Specific:";
            this.rbSpecificInstitutions.UseVisualStyleBackColor = true;
            // 
            // linkSelectInstitutions
            // 
            this.linkSelectInstitutions.AutoSize = true;
            this.linkSelectInstitutions.Location = new System.Drawing.Point(142, 50);
            this.linkSelectInstitutions.Name = "linkSelectInstitutions";
            this.linkSelectInstitutions.Size = new System.Drawing.Size(46, 13);
            this.linkSelectInstitutions.TabIndex = 3;
            this.linkSelectInstitutions.TabStop = true;
            this.linkSelectInstitutions.Text = "Select...";
            this.linkSelectInstitutions.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkSelectInstitutions_LinkClicked);
            // 
            // treeInstitutions
            // 
            this.treeInstitutions.Location = new System.Drawing.Point(76, 12);
            this.treeInstitutions.Name = "treeInstitutions";
            this.treeInstitutions.Size = new System.Drawing.Size(324, 308);
            this.treeInstitutions.TabIndex = 7;
            this.treeInstitutions.Visible = false;
            // 
            // btnNext
            // 
            this.btnNext.Location = new System.Drawing.Point(244, 289);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(75, 23);
            this.btnNext.TabIndex = 5;
            this.btnNext.Text = "Next >";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(325, 289);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 6;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // BranchMappingWizard
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(412, 324);
            this.Controls.Add(this.treeInstitutions);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.grpInstitutions);
            this.Controls.Add(this.grpDeposit);
            this.Controls.Add(this.grpLocation);
            this.Controls.Add(this.cmbDataSource);
            this.Controls.Add(this.lblDataSource);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BranchMappingWizard";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Branch Mapping - Step 1 of 2";
            this.grpLocation.ResumeLayout(false);
            this.grpLocation.PerformLayout();
            this.grpDeposit.ResumeLayout(false);
            this.grpDeposit.PerformLayout();
            this.grpInstitutions.ResumeLayout(false);
            this.grpInstitutions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}

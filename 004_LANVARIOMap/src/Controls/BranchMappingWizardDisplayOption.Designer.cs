namespace LANVARIO.Map.Controls
{
    partial class BranchMappingWizardDisplayOption
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
            this.lblDisplayOption = new System.Windows.Forms.Label();
            this.dgSelectOption = new System.Windows.Forms.DataGridView();
            this.chkSelect = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.branch_count = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.id = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.name = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.H_Id = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.H_Name = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Type = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Type1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.display = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.lblMaxItems = new System.Windows.Forms.Label();
            this.lblunit = new System.Windows.Forms.Label();
            this.txtMaxItems = new System.Windows.Forms.TextBox();
            this.chkDisplayRest = new System.Windows.Forms.CheckBox();
            this.lblBranchSymbol = new System.Windows.Forms.Label();
            this.lblColorby = new System.Windows.Forms.Label();
            this.cmbColorby = new System.Windows.Forms.ComboBox();
            this.chkGraduatedSymbol = new System.Windows.Forms.CheckBox();
            this.chlLabelBy = new System.Windows.Forms.ComboBox();
            this.lblLabelBy = new System.Windows.Forms.Label();
            this.btnReset = new System.Windows.Forms.Button();
            this.btnPrevious = new System.Windows.Forms.Button();
            this.btnFinish = new System.Windows.Forms.Button();
            this.styleSampleBitmapButtonBranchSymbol = new MapInfo.Windows.Controls.StyleSampleBitmapButton();
            this.lblDisplayRest = new System.Windows.Forms.Label();
            this.progressBarBranch = new System.Windows.Forms.ProgressBar();
            ((System.ComponentModel.ISupportInitialize)(this.dgSelectOption)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonBranchSymbol)).BeginInit();
            this.SuspendLayout();
            // 
            // lblDisplayOption
            // 
            this.lblDisplayOption.AutoSize = true;
            this.lblDisplayOption.Location = new System.Drawing.Point(12, 9);
            this.lblDisplayOption.Name = "lblDisplayOption";
            this.lblDisplayOption.Size = new System.Drawing.Size(80, 13);
            this.lblDisplayOption.TabIndex = 0;
            this.lblDisplayOption.Text = "Display Options";
            // 
            // dgSelectOption
            // 
            this.dgSelectOption.AllowUserToAddRows = false;
            this.dgSelectOption.AllowUserToDeleteRows = false;
            this.dgSelectOption.AllowUserToResizeRows = false;
            this.dgSelectOption.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgSelectOption.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chkSelect,
            this.branch_count,
            this.id,
            this.name,
            this.H_Id,
            this.H_Name,
            this.Type,
            this.Type1,
            this.display});
            this.dgSelectOption.Location = new System.Drawing.Point(12, 32);
            this.dgSelectOption.Name = "dgSelectOption";
            this.dgSelectOption.ReadOnly = true;
            this.dgSelectOption.RowHeadersVisible = false;
            this.dgSelectOption.Size = new System.Drawing.Size(590, 229);
            this.dgSelectOption.TabIndex = 1;
            this.dgSelectOption.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgSelectOption_CellClick);
            this.dgSelectOption.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgSelectOption_CellDoubleClick);
            this.dgSelectOption.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.dgSelectOption_DataBindingComplete);
            // 
            // chkSelect
            // 
            this.chkSelect.FillWeight = 10F;
            this.chkSelect.HeaderText = "";
            this.chkSelect.Name = "chkSelect";
            this.chkSelect.ReadOnly = true;
            this.chkSelect.Width = 25;
            // 
            // branch_count
            // 
            this.branch_count.DataPropertyName = "branch_count";
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black;
            this.branch_count.DefaultCellStyle = dataGridViewCellStyle1;
            this.branch_count.HeaderText = "Branch(#)";
            this.branch_count.Name = "branch_count";
            this.branch_count.ReadOnly = true;
            this.branch_count.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // id
            // 
            this.id.DataPropertyName = "Id";
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black;
            this.id.DefaultCellStyle = dataGridViewCellStyle2;
            this.id.HeaderText = "Id";
            this.id.Name = "id";
            this.id.ReadOnly = true;
            this.id.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // name
            // 
            this.name.DataPropertyName = "name";
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black;
            this.name.DefaultCellStyle = dataGridViewCellStyle3;
            this.name.HeaderText = "Name";
            this.name.Name = "name";
            this.name.ReadOnly = true;
            this.name.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // H_Id
            // 
            this.H_Id.DataPropertyName = "H_Id";
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black;
            this.H_Id.DefaultCellStyle = dataGridViewCellStyle4;
            this.H_Id.HeaderText = "H_Id";
            this.H_Id.Name = "H_Id";
            this.H_Id.ReadOnly = true;
            this.H_Id.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.H_Id.Visible = false;
            // 
            // H_Name
            // 
            this.H_Name.DataPropertyName = "h_name";
            dataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black;
            this.H_Name.DefaultCellStyle = dataGridViewCellStyle5;
            this.H_Name.HeaderText = "H_Name";
            this.H_Name.Name = "H_Name";
            this.H_Name.ReadOnly = true;
            this.H_Name.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.H_Name.Visible = false;
            // 
            // Type
            // 
            this.Type.DataPropertyName = "type";
            dataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black;
            this.Type.DefaultCellStyle = dataGridViewCellStyle6;
            this.Type.HeaderText = "Type";
            this.Type.Name = "Type";
            this.Type.ReadOnly = true;
            this.Type.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
            // 
            // Type1
            // 
            this.Type1.DataPropertyName = "type1";
            dataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black;
            this.Type1.DefaultCellStyle = dataGridViewCellStyle7;
            this.Type1.HeaderText = "Type1";
            this.Type1.Name = "Type1";
            this.Type1.ReadOnly = true;
            this.Type1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.Type1.Visible = false;
            // 
            // display
            // 
            dataGridViewCellStyle8.BackColor = System.Drawing.Color.White;
            dataGridViewCellStyle8.ForeColor = System.Drawing.Color.White;
            dataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle8.SelectionForeColor = System.Drawing.Color.White;
            this.display.DefaultCellStyle = dataGridViewCellStyle8;
            this.display.HeaderText = "Display";
            this.display.Name = "display";
            this.display.ReadOnly = true;
            this.display.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.display.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.display.Width = 50;
            // 
            // lblMaxItems
            // 
            this.lblMaxItems.AutoSize = true;
            this.lblMaxItems.Location = new System.Drawing.Point(9, 288);
            this.lblMaxItems.Name = "lblMaxItems";
            this.lblMaxItems.Size = new System.Drawing.Size(128, 13);
            this.lblMaxItems.TabIndex = 2;
            this.lblMaxItems.Text = "Max # of Individual Items:";
            // 
            // lblunit
            // 
            this.lblunit.AutoSize = true;
            this.lblunit.Location = new System.Drawing.Point(190, 287);
            this.lblunit.Name = "lblunit";
            this.lblunit.Size = new System.Drawing.Size(40, 13);
            this.lblunit.TabIndex = 3;
            this.lblunit.Text = "(1 - 20)";
            // 
            // txtMaxItems
            // 
            this.txtMaxItems.BackColor = System.Drawing.Color.White;
            this.txtMaxItems.Location = new System.Drawing.Point(143, 284);
            this.txtMaxItems.Name = "txtMaxItems";
            this.txtMaxItems.Size = new System.Drawing.Size(41, 20);
            this.txtMaxItems.TabIndex = 4;
            this.txtMaxItems.Text = "10";
            this.txtMaxItems.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtMaxItems_KeyPress);
            this.txtMaxItems.KeyUp += new System.Windows.Forms.KeyEventHandler(this.txtMaxItems_KeyUp);
            // 
            // chkDisplayRest
            // 
            this.chkDisplayRest.AutoSize = true;
            this.chkDisplayRest.Location = new System.Drawing.Point(273, 286);
            this.chkDisplayRest.Name = "chkDisplayRest";
            this.chkDisplayRest.Size = new System.Drawing.Size(85, 17);
            this.chkDisplayRest.TabIndex = 5;
            this.chkDisplayRest.Text = "Display Rest";
            this.chkDisplayRest.UseVisualStyleBackColor = true;
            this.chkDisplayRest.CheckedChanged += new System.EventHandler(this.chkDisplayRest_CheckedChanged);
            // 
            // lblBranchSymbol
            // 
            this.lblBranchSymbol.AutoSize = true;
            this.lblBranchSymbol.Location = new System.Drawing.Point(40, 317);
            this.lblBranchSymbol.Name = "lblBranchSymbol";
            this.lblBranchSymbol.Size = new System.Drawing.Size(78, 13);
            this.lblBranchSymbol.TabIndex = 8;
            this.lblBranchSymbol.Text = "Branch Symbol";
            // 
            // lblColorby
            // 
            this.lblColorby.AutoSize = true;
            this.lblColorby.Location = new System.Drawing.Point(9, 346);
            this.lblColorby.Name = "lblColorby";
            this.lblColorby.Size = new System.Drawing.Size(48, 13);
            this.lblColorby.TabIndex = 9;
            this.lblColorby.Text = "Color by:";
            // 
            // cmbColorby
            // 
            this.cmbColorby.FormattingEnabled = true;
            this.cmbColorby.Location = new System.Drawing.Point(68, 343);
            this.cmbColorby.Name = "cmbColorby";
            this.cmbColorby.Size = new System.Drawing.Size(121, 21);
            this.cmbColorby.TabIndex = 10;
            this.cmbColorby.SelectedIndexChanged += new System.EventHandler(this.cmbColorby_SelectedIndexChanged);
            this.cmbColorby.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.comboBox_KeyPress);
            // 
            // chkGraduatedSymbol
            // 
            this.chkGraduatedSymbol.AutoSize = true;
            this.chkGraduatedSymbol.Checked = true;
            this.chkGraduatedSymbol.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkGraduatedSymbol.Location = new System.Drawing.Point(12, 380);
            this.chkGraduatedSymbol.Name = "chkGraduatedSymbol";
            this.chkGraduatedSymbol.Size = new System.Drawing.Size(113, 17);
            this.chkGraduatedSymbol.TabIndex = 11;
            this.chkGraduatedSymbol.Text = "Graduated Symbol";
            this.chkGraduatedSymbol.UseVisualStyleBackColor = true;
            this.chkGraduatedSymbol.CheckedChanged += new System.EventHandler(this.chkGraduatedSymbol_CheckedChanged);
            // 
            // chlLabelBy
            // 
            this.chlLabelBy.FormattingEnabled = true;
            this.chlLabelBy.Location = new System.Drawing.Point(68, 413);
            this.chlLabelBy.Name = "chlLabelBy";
            this.chlLabelBy.Size = new System.Drawing.Size(121, 21);
            this.chlLabelBy.TabIndex = 13;
            this.chlLabelBy.SelectedIndexChanged += new System.EventHandler(this.chlLabelBy_SelectedIndexChanged);
            this.chlLabelBy.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.comboBox_KeyPress);
            // 
            // lblLabelBy
            // 
            this.lblLabelBy.AutoSize = true;
            this.lblLabelBy.Location = new System.Drawing.Point(9, 416);
            this.lblLabelBy.Name = "lblLabelBy";
            this.lblLabelBy.Size = new System.Drawing.Size(50, 13);
            this.lblLabelBy.TabIndex = 12;
            this.lblLabelBy.Text = "Label by:";
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(9, 475);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(75, 23);
            this.btnReset.TabIndex = 14;
            this.btnReset.Text = "Reset";
            this.btnReset.UseVisualStyleBackColor = true;
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // btnPrevious
            // 
            this.btnPrevious.Location = new System.Drawing.Point(439, 475);
            this.btnPrevious.Name = "btnPrevious";
            this.btnPrevious.Size = new System.Drawing.Size(79, 23);
            this.btnPrevious.TabIndex = 15;
            this.btnPrevious.Text = "Previous";
            this.btnPrevious.UseVisualStyleBackColor = true;
            this.btnPrevious.Click += new System.EventHandler(this.btnPrevious_Click);
            // 
            // btnFinish
            // 
            this.btnFinish.Location = new System.Drawing.Point(523, 475);
            this.btnFinish.Name = "btnFinish";
            this.btnFinish.Size = new System.Drawing.Size(79, 23);
            this.btnFinish.TabIndex = 16;
            this.btnFinish.Text = "Finish";
            this.btnFinish.UseVisualStyleBackColor = true;
            this.btnFinish.Click += new System.EventHandler(this.btnFinish_Click);
            // 
            // styleSampleBitmapButtonBranchSymbol
            // 
            this.styleSampleBitmapButtonBranchSymbol.ButtonType = default(MapInfo.Windows.Controls.CustomBitmapButton.Types);
            this.styleSampleBitmapButtonBranchSymbol.FlatMode = false;
            this.styleSampleBitmapButtonBranchSymbol.Image = null;
            this.styleSampleBitmapButtonBranchSymbol.Location = new System.Drawing.Point(12, 314);
            this.styleSampleBitmapButtonBranchSymbol.Name = "styleSampleBitmapButtonBranchSymbol";
            this.styleSampleBitmapButtonBranchSymbol.PaintFocusRectangle = false;
            this.styleSampleBitmapButtonBranchSymbol.Size = new System.Drawing.Size(21, 20);
            this.styleSampleBitmapButtonBranchSymbol.TabIndex = 17;
            this.styleSampleBitmapButtonBranchSymbol.Toggled = false;
            this.styleSampleBitmapButtonBranchSymbol.DoubleClick += new System.EventHandler(this.styleSampleBitmapButtonBranchSymbol_DoubleClick);
            // 
            // lblDisplayRest
            // 
            this.lblDisplayRest.AutoSize = true;
            this.lblDisplayRest.BackColor = System.Drawing.Color.Gray;
            this.lblDisplayRest.Location = new System.Drawing.Point(364, 284);
            this.lblDisplayRest.MaximumSize = new System.Drawing.Size(20, 20);
            this.lblDisplayRest.MinimumSize = new System.Drawing.Size(19, 19);
            this.lblDisplayRest.Name = "lblDisplayRest";
            this.lblDisplayRest.Size = new System.Drawing.Size(19, 19);
            this.lblDisplayRest.TabIndex = 20;
            this.lblDisplayRest.Click += new System.EventHandler(this.lblDisplayRest_Click);
            // 
            // progressBarBranch
            // 
            this.progressBarBranch.Location = new System.Drawing.Point(204, 494);
            this.progressBarBranch.Name = "progressBarBranch";
            this.progressBarBranch.Size = new System.Drawing.Size(194, 13);
            this.progressBarBranch.TabIndex = 21;
            this.progressBarBranch.Value = 20;
            this.progressBarBranch.Visible = false;
            // 
            // BranchMappingWizardDisplayOption
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(616, 519);
            this.Controls.Add(this.progressBarBranch);
            this.Controls.Add(this.lblDisplayRest);
            this.Controls.Add(this.styleSampleBitmapButtonBranchSymbol);
            this.Controls.Add(this.btnFinish);
            this.Controls.Add(this.btnPrevious);
            this.Controls.Add(this.btnReset);
            this.Controls.Add(this.chlLabelBy);
            this.Controls.Add(this.lblLabelBy);
            this.Controls.Add(this.chkGraduatedSymbol);
            this.Controls.Add(this.cmbColorby);
            this.Controls.Add(this.lblColorby);
            this.Controls.Add(this.lblBranchSymbol);
            this.Controls.Add(this.chkDisplayRest);
            this.Controls.Add(this.txtMaxItems);
            this.Controls.Add(this.lblunit);
            this.Controls.Add(this.lblMaxItems);
            this.Controls.Add(this.dgSelectOption);
            this.Controls.Add(this.lblDisplayOption);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BranchMappingWizardDisplayOption";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Branch Mapping Wizard: Step 2 of 2";
            ((System.ComponentModel.ISupportInitialize)(this.dgSelectOption)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonBranchSymbol)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblDisplayOption;
        private System.Windows.Forms.DataGridView dgSelectOption;
        private System.Windows.Forms.Label lblMaxItems;
        private System.Windows.Forms.Label lblunit;
        private System.Windows.Forms.TextBox txtMaxItems;
        private System.Windows.Forms.CheckBox chkDisplayRest;
        private System.Windows.Forms.Label lblBranchSymbol;
        private System.Windows.Forms.Label lblColorby;
        private System.Windows.Forms.ComboBox cmbColorby;
        private System.Windows.Forms.CheckBox chkGraduatedSymbol;
        private System.Windows.Forms.ComboBox chlLabelBy;
        private System.Windows.Forms.Label lblLabelBy;
        private System.Windows.Forms.Button btnReset;
        private System.Windows.Forms.Button btnPrevious;
        private System.Windows.Forms.Button btnFinish;
        private MapInfo.Windows.Controls.StyleSampleBitmapButton styleSampleBitmapButtonBranchSymbol;
        private System.Windows.Forms.Label lblDisplayRest;
        private System.Windows.Forms.ProgressBar progressBarBranch;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chkSelect;
        private System.Windows.Forms.DataGridViewTextBoxColumn branch_count;
        private System.Windows.Forms.DataGridViewTextBoxColumn id;
        private System.Windows.Forms.DataGridViewTextBoxColumn name;
        private System.Windows.Forms.DataGridViewTextBoxColumn H_Id;
        private System.Windows.Forms.DataGridViewTextBoxColumn H_Name;
        private System.Windows.Forms.DataGridViewTextBoxColumn Type;
        private System.Windows.Forms.DataGridViewTextBoxColumn Type1;
        private System.Windows.Forms.DataGridViewTextBoxColumn display;
    }
}

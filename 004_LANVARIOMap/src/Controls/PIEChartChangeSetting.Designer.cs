using System;
using System.Windows.Forms;
using LANVARIO.Map.Manager;
using LANVARIO.Map.Controls;

namespace LANVARIO.Map.Controls
{
    partial class PIEChartChangeSetting
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.GBPieStyle = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.cmbPieColumn = new System.Windows.Forms.ComboBox();            
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.lblforvalue = new System.Windows.Forms.Label();
            this.txtMaxValue = new MapInfo.Windows.Controls.NumericTextBox();
            this.chkHalfPie = new System.Windows.Forms.CheckBox();
            this.chkGraduated = new System.Windows.Forms.CheckBox();
            this.label1 = new System.Windows.Forms.Label();
            this.numericTextBoxDiameter = new MapInfo.Windows.Controls.NumericTextBox();
            this.lblMax = new System.Windows.Forms.Label();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.GBPieStyle.SuspendLayout();
            
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Location = new System.Drawing.Point(12, 12);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(331, 321);
            this.tabControl1.TabIndex = 0;
            // 
            // tabPage1
            // 
            this.tabPage1.BackColor = System.Drawing.SystemColors.Control;
            this.tabPage1.Controls.Add(this.btnCancel);
            this.tabPage1.Controls.Add(this.btnOK);
            this.tabPage1.Controls.Add(this.GBPieStyle);
            this.tabPage1.Controls.Add(this.groupBox1);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(323, 295);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "Setting";
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(228, 260);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.ButtonCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(147, 260);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.ButtonOK_Click);
            // 
            // GBPieStyle
            // 
            this.GBPieStyle.Controls.Add(this.tableLayoutPanel1);
            this.GBPieStyle.Controls.Add(this.cmbPieColumn);
            this.GBPieStyle.Location = new System.Drawing.Point(7, 130);
            this.GBPieStyle.Name = "GBPieStyle";
            this.GBPieStyle.Size = new System.Drawing.Size(310, 70);
            this.GBPieStyle.TabIndex = 3;
            this.GBPieStyle.TabStop = false;
            this.GBPieStyle.Text = "Style";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.Location = new System.Drawing.Point(10, 24);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(33, 38);
            this.tableLayoutPanel1.TabIndex = 1;
            // 
            // cmbPieColumn
            // 
            this.cmbPieColumn.FormattingEnabled = true;
            this.cmbPieColumn.Location = new System.Drawing.Point(49, 30);
            this.cmbPieColumn.Name = "cmbPieColumn";
            this.cmbPieColumn.Size = new System.Drawing.Size(255, 21);
            this.cmbPieColumn.TabIndex = 0;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.lblforvalue);
            this.groupBox1.Controls.Add(this.txtMaxValue);
            this.groupBox1.Controls.Add(this.chkHalfPie);
            this.groupBox1.Controls.Add(this.chkGraduated);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.numericTextBoxDiameter);
            this.groupBox1.Controls.Add(this.lblMax);
            this.groupBox1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.groupBox1.Location = new System.Drawing.Point(6, 3);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(311, 117);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Pie Dimensions";
            // 
            // lblforvalue
            // 
            this.lblforvalue.AutoSize = true;
            this.lblforvalue.Enabled = false;
            this.lblforvalue.Location = new System.Drawing.Point(206, 39);
            this.lblforvalue.Name = "lblforvalue";
            this.lblforvalue.Size = new System.Drawing.Size(51, 13);
            this.lblforvalue.TabIndex = 10;
            this.lblforvalue.Text = "for value:";
            // 
            // txtMaxValue
            // 
            this.txtMaxValue.AllowBlank = true;
            this.txtMaxValue.AllowNegative = true;
            this.txtMaxValue.AllowZero = true;
            this.txtMaxValue.Enabled = false;
            this.txtMaxValue.ErrorMsg = "";
            this.txtMaxValue.IsValid = true;
            this.txtMaxValue.Location = new System.Drawing.Point(261, 36);
            this.txtMaxValue.MaxValue = 0;
            this.txtMaxValue.MinValue = 0;
            this.txtMaxValue.Name = "txtMaxValue";
            this.txtMaxValue.Size = new System.Drawing.Size(44, 20);
            this.txtMaxValue.TabIndex = 9;
            this.txtMaxValue.Text = "Max";
            this.txtMaxValue.UseMinMaxRange = false;
            // 
            // chkHalfPie
            // 
            this.chkHalfPie.AutoSize = true;
            this.chkHalfPie.Location = new System.Drawing.Point(165, 79);
            this.chkHalfPie.Name = "chkHalfPie";
            this.chkHalfPie.Size = new System.Drawing.Size(63, 17);
            this.chkHalfPie.TabIndex = 7;
            this.chkHalfPie.Tag = "";
            this.chkHalfPie.Text = "Half Pie";
            this.chkHalfPie.UseVisualStyleBackColor = true;
            // 
            // chkGraduated
            // 
            this.chkGraduated.AutoSize = true;
            this.chkGraduated.Location = new System.Drawing.Point(73, 79);
            this.chkGraduated.Name = "chkGraduated";
            this.chkGraduated.Size = new System.Drawing.Size(76, 17);
            this.chkGraduated.TabIndex = 6;
            this.chkGraduated.Text = "Graduated";
            this.chkGraduated.UseVisualStyleBackColor = true;
            this.chkGraduated.CheckedChanged += new System.EventHandler(this.ChkGraduated_CheckedChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(187, 38);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(15, 13);
            this.label1.TabIndex = 5;
            this.label1.Text = "in";
            // 
            // numericTextBoxDiameter
            // 
            this.numericTextBoxDiameter.AllowBlank = true;
            this.numericTextBoxDiameter.AllowNegative = true;
            this.numericTextBoxDiameter.AllowZero = true;
            this.numericTextBoxDiameter.ErrorMsg = "";
            this.numericTextBoxDiameter.IsValid = true;
            this.numericTextBoxDiameter.Location = new System.Drawing.Point(112, 35);
            this.numericTextBoxDiameter.MaxValue = 0;
            this.numericTextBoxDiameter.MinValue = 0;
            this.numericTextBoxDiameter.Name = "numericTextBoxDiameter";
            this.numericTextBoxDiameter.Size = new System.Drawing.Size(69, 20);
            this.numericTextBoxDiameter.TabIndex = 8;
            this.numericTextBoxDiameter.UseMinMaxRange = false;
            this.numericTextBoxDiameter.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.NumericTextBoxDiameter_KeyPress);
            this.numericTextBoxDiameter.Validating += new System.ComponentModel.CancelEventHandler(this.numericTextBoxDiameter_Validating);
            // 
            // lblMax
            // 
            this.lblMax.AutoSize = true;
            this.lblMax.Location = new System.Drawing.Point(18, 36);
            this.lblMax.Name = "lblMax";
            this.lblMax.Size = new System.Drawing.Size(88, 13);
            this.lblMax.TabIndex = 0;
            this.lblMax.Text = "Diameter (0.1-10)";
            // 
            // PIEChartChangeSetting
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(355, 338);
            this.Controls.Add(this.tabControl1);
            this.Name = "PIEChartChangeSetting";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Pie Chart Theme";
            this.Load += new System.EventHandler(this.PIEChartChangeSetting_Load);
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            
            this.GBPieStyle.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        private TabControl tabControl1;
        private TabPage tabPage1;
        private GroupBox groupBox1;
        private CheckBox chkHalfPie;
        private CheckBox chkGraduated;
        private Label label1;        
        private MapInfo.Windows.Controls.NumericTextBox numericTextBoxDiameter;
        private Label lblMax;
        private Button btnCancel;
        private Button btnOK;
        private GroupBox GBPieStyle;
        private ComboBox cmbPieColumn;
        private TableLayoutPanel tableLayoutPanel1;
        private Label lblforvalue;
        private MapInfo.Windows.Controls.NumericTextBox txtMaxValue;


    }
}

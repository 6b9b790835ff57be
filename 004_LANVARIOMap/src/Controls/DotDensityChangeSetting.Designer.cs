namespace LANVARIO.Map.Controls
{
    partial class DotDensityChangeSetting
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
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cmbDotSize = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.txtDotValue = new System.Windows.Forms.TextBox();
            this.lblMax = new System.Windows.Forms.Label();
            this.stylebitmapButton = new MapInfo.Windows.Controls.StyleSampleBitmapButton();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.stylebitmapButton)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.cmbDotSize);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.txtDotValue);
            this.groupBox1.Controls.Add(this.lblMax);
            this.groupBox1.Controls.Add(this.stylebitmapButton);
            this.groupBox1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.groupBox1.Location = new System.Drawing.Point(12, 14);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(268, 250);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Dot Density";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(44, 122);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(51, 13);
            this.label2.TabIndex = 4;
            this.label2.Text = "Dot Color";
            // 
            // cmbDotSize
            // 
            this.cmbDotSize.FormattingEnabled = true;
            this.cmbDotSize.Location = new System.Drawing.Point(114, 77);
            this.cmbDotSize.Name = "cmbDotSize";
            this.cmbDotSize.Size = new System.Drawing.Size(82, 21);
            this.cmbDotSize.TabIndex = 3;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(42, 81);
            this.label1.Name = "labelSideLegend";
            this.label1.Size = new System.Drawing.Size(47, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "Dot Size";
            // 
            // txtDotValue
            // 
            this.txtDotValue.Location = new System.Drawing.Point(114, 44);
            this.txtDotValue.MaxLength = 999;
            this.txtDotValue.Name = "txtDotValue";
            this.txtDotValue.Size = new System.Drawing.Size(82, 20);
            this.txtDotValue.TabIndex = 1;
            this.txtDotValue.TextChanged += new System.EventHandler(this.txtDotValue_TextChanged);
            this.txtDotValue.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtDotValue_KeyPress);
            // 
            // lblMax
            // 
            this.lblMax.AutoSize = true;
            this.lblMax.Location = new System.Drawing.Point(18, 48);
            this.lblMax.Name = "lblMax";
            this.lblMax.Size = new System.Drawing.Size(91, 13);
            this.lblMax.TabIndex = 0;
            this.lblMax.Text = "Max Dots (1-999):";
            // 
            // stylebitmapButton
            // 
            this.stylebitmapButton.ButtonType = MapInfo.Windows.Controls.CustomBitmapButton.Types.ButtonMouseOver;
            this.stylebitmapButton.FlatMode = false;
            this.stylebitmapButton.Image = null;
            this.stylebitmapButton.Location = new System.Drawing.Point(117, 111);
            this.stylebitmapButton.Name = "stylebitmapButton";
            this.stylebitmapButton.PaintFocusRectangle = true;
            this.stylebitmapButton.Size = new System.Drawing.Size(48, 34);
            this.stylebitmapButton.TabIndex = 5;
            this.stylebitmapButton.Toggled = false;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(151, 224);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(66, 224);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // DotDensityChangeSetting
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(292, 278);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.groupBox1);
            this.Name = "DotDensityChangeSetting";
            this.Text = "Dot Density Theme";
            this.Load += new System.EventHandler(this.DotDensityChangeSetting_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.stylebitmapButton)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cmbDotSize;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtDotValue;
        private System.Windows.Forms.Label lblMax;
        public MapInfo.Windows.Controls.StyleSampleBitmapButton stylebitmapButton;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;




    }
}

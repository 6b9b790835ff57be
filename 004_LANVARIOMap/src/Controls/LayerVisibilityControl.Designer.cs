namespace LANVARIO.Map.Controls
{
    partial class LayerVisibilityControl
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.chkVisible = new System.Windows.Forms.CheckBox();
            this.visibleRangeControl1 = new MapInfo.Windows.Controls.VisibleRangeControl();
            this.styleSampleBitmapButtonArea = new MapInfo.Windows.Controls.StyleSampleBitmapButton();
            this.groupBoxStyleButtons = new System.Windows.Forms.GroupBox();
            this.styleSampleBitmapButtonSymbol = new MapInfo.Windows.Controls.StyleSampleBitmapButton();
            this.styleSampleBitmapButtonLine = new MapInfo.Windows.Controls.StyleSampleBitmapButton();
            this.groupBoxStyleSample = new System.Windows.Forms.GroupBox();
            this.styleSample1 = new MapInfo.Windows.Controls.StyleSample();
            this.lblLabels = new System.Windows.Forms.Label();
            this.lblCurrentSetting = new System.Windows.Forms.Label();
            this.cboCurrentSetting = new System.Windows.Forms.ComboBox();
            this.btnChangeLabels = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonArea)).BeginInit();
            this.groupBoxStyleButtons.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonSymbol)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonLine)).BeginInit();
            this.groupBoxStyleSample.SuspendLayout();
            this.SuspendLayout();
            // 
            // chkVisible
            // 
            this.chkVisible.AutoSize = true;
            this.chkVisible.Location = new System.Drawing.Point(12, 12);
            this.chkVisible.Name = "chkVisible";
            this.chkVisible.Size = new System.Drawing.Size(56, 17);
            this.chkVisible.TabIndex = 0;
            this.chkVisible.Text = "&Visible";
            this.chkVisible.UseVisualStyleBackColor = true;
            // 
            // visibleRangeControl1
            // 
            this.visibleRangeControl1.DistanceUnit = MapInfo.Geometry.DistanceUnit.Kilometer;
            this.visibleRangeControl1.Location = new System.Drawing.Point(12, 32);
            this.visibleRangeControl1.Name = "visibleRangeControl1";
            this.visibleRangeControl1.Size = new System.Drawing.Size(277, 79);
            this.visibleRangeControl1.TabIndex = 1;
            this.visibleRangeControl1.VisibleRangeEnabled = false;
            // 
            // styleSampleBitmapButtonArea
            // 
            this.styleSampleBitmapButtonArea.ButtonType = MapInfo.Windows.Controls.CustomBitmapButton.Types.Normal;
            this.styleSampleBitmapButtonArea.FlatMode = false;
            this.styleSampleBitmapButtonArea.Image = null;
            this.styleSampleBitmapButtonArea.Location = new System.Drawing.Point(16, 20);
            this.styleSampleBitmapButtonArea.Name = "styleSampleBitmapButtonArea";
            this.styleSampleBitmapButtonArea.PaintFocusRectangle = false;
            this.styleSampleBitmapButtonArea.Size = new System.Drawing.Size(40, 40);
            this.styleSampleBitmapButtonArea.TabIndex = 2;
            this.styleSampleBitmapButtonArea.Toggled = false;
            this.styleSampleBitmapButtonArea.Click += new System.EventHandler(this.styleSampleBitmapButtonArea_Click);
            // 
            // groupBoxStyleButtons
            // 
            this.groupBoxStyleButtons.Controls.Add(this.styleSampleBitmapButtonSymbol);
            this.groupBoxStyleButtons.Controls.Add(this.styleSampleBitmapButtonLine);
            this.groupBoxStyleButtons.Controls.Add(this.styleSampleBitmapButtonArea);
            this.groupBoxStyleButtons.Location = new System.Drawing.Point(8, 112);
            this.groupBoxStyleButtons.Name = "groupBoxStyleButtons";
            this.groupBoxStyleButtons.Size = new System.Drawing.Size(180, 76);
            this.groupBoxStyleButtons.TabIndex = 3;
            this.groupBoxStyleButtons.TabStop = false;
            this.groupBoxStyleButtons.Text = "&Style";
            // 
            // styleSampleBitmapButtonSymbol
            // 
            this.styleSampleBitmapButtonSymbol.ButtonType = MapInfo.Windows.Controls.CustomBitmapButton.Types.Normal;
            this.styleSampleBitmapButtonSymbol.FlatMode = false;
            this.styleSampleBitmapButtonSymbol.Image = null;
            this.styleSampleBitmapButtonSymbol.Location = new System.Drawing.Point(120, 20);
            this.styleSampleBitmapButtonSymbol.Name = "styleSampleBitmapButtonSymbol";
            this.styleSampleBitmapButtonSymbol.PaintFocusRectangle = false;
            this.styleSampleBitmapButtonSymbol.Size = new System.Drawing.Size(40, 40);
            this.styleSampleBitmapButtonSymbol.TabIndex = 4;
            this.styleSampleBitmapButtonSymbol.Toggled = false;
            this.styleSampleBitmapButtonSymbol.Click += new System.EventHandler(this.styleSampleBitmapButtonSymbol_Click);
            // 
            // styleSampleBitmapButtonLine
            // 
            this.styleSampleBitmapButtonLine.ButtonType = MapInfo.Windows.Controls.CustomBitmapButton.Types.Normal;
            this.styleSampleBitmapButtonLine.FlatMode = false;
            this.styleSampleBitmapButtonLine.Image = null;
            this.styleSampleBitmapButtonLine.Location = new System.Drawing.Point(68, 20);
            this.styleSampleBitmapButtonLine.Name = "styleSampleBitmapButtonLine";
            this.styleSampleBitmapButtonLine.PaintFocusRectangle = false;
            this.styleSampleBitmapButtonLine.Size = new System.Drawing.Size(40, 40);
            this.styleSampleBitmapButtonLine.TabIndex = 3;
            this.styleSampleBitmapButtonLine.Toggled = false;
            this.styleSampleBitmapButtonLine.Click += new System.EventHandler(this.styleSampleBitmapButtonLine_Click);
            // 
            // groupBoxStyleSample
            // 
            this.groupBoxStyleSample.Controls.Add(this.styleSample1);
            this.groupBoxStyleSample.Location = new System.Drawing.Point(288, 12);
            this.groupBoxStyleSample.Name = "groupBoxStyleSample";
            this.groupBoxStyleSample.Size = new System.Drawing.Size(176, 172);
            this.groupBoxStyleSample.TabIndex = 4;
            this.groupBoxStyleSample.TabStop = false;
            this.groupBoxStyleSample.Text = "Sample";
            // 
            // styleSample1
            // 
            this.styleSample1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.styleSample1.IgnoreLostFocusEvent = false;
            this.styleSample1.Location = new System.Drawing.Point(4, 16);
            this.styleSample1.Name = "styleSample1";
            this.styleSample1.Size = new System.Drawing.Size(176, 172);
            this.styleSample1.TabIndex = 7;
            this.styleSample1.Text = "styleSample1";
            // 
            // lblLabels
            // 
            this.lblLabels.AutoSize = true;
            this.lblLabels.Location = new System.Drawing.Point(16, 196);
            this.lblLabels.Name = "lblLabels";
            this.lblLabels.Size = new System.Drawing.Size(41, 13);
            this.lblLabels.TabIndex = 5;
            this.lblLabels.Text = "Labels:";
            // 
            // lblCurrentSetting
            // 
            this.lblCurrentSetting.AutoSize = true;
            this.lblCurrentSetting.Location = new System.Drawing.Point(16, 220);
            this.lblCurrentSetting.Name = "lblCurrentSetting";
            this.lblCurrentSetting.Size = new System.Drawing.Size(80, 13);
            this.lblCurrentSetting.TabIndex = 6;
            this.lblCurrentSetting.Text = "&Current Setting:";
            // 
            // cboCurrentSetting
            // 
            this.cboCurrentSetting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboCurrentSetting.FormattingEnabled = true;
            this.cboCurrentSetting.Location = new System.Drawing.Point(100, 216);
            this.cboCurrentSetting.Name = "cboCurrentSetting";
            this.cboCurrentSetting.Size = new System.Drawing.Size(184, 21);
            this.cboCurrentSetting.TabIndex = 7;
            this.cboCurrentSetting.SelectedIndexChanged += new System.EventHandler(this.cboCurrentSetting_SelectedIndexChanged);
            // 
            // btnChangeLabels
            // 
            this.btnChangeLabels.Location = new System.Drawing.Point(296, 216);
            this.btnChangeLabels.Name = "btnChangeLabels";
            this.btnChangeLabels.Size = new System.Drawing.Size(164, 23);
            this.btnChangeLabels.TabIndex = 8;
            this.btnChangeLabels.Text = "Change &Label Display";
            this.btnChangeLabels.UseVisualStyleBackColor = true;
            this.btnChangeLabels.Click += new System.EventHandler(this.btnChangeLabels_Click);
            // 
            // LayerVisibilityControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnChangeLabels);
            this.Controls.Add(this.cboCurrentSetting);
            this.Controls.Add(this.lblCurrentSetting);
            this.Controls.Add(this.lblLabels);
            this.Controls.Add(this.groupBoxStyleSample);
            this.Controls.Add(this.groupBoxStyleButtons);
            this.Controls.Add(this.visibleRangeControl1);
            this.Controls.Add(this.chkVisible);
            this.Name = "LayerVisibilityControl";
            this.Size = new System.Drawing.Size(475, 254);
            this.Load += new System.EventHandler(this.LayerVisibilityControl_Load);
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonArea)).EndInit();
            this.groupBoxStyleButtons.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonSymbol)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonLine)).EndInit();
            this.groupBoxStyleSample.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.CheckBox chkVisible;
        private MapInfo.Windows.Controls.VisibleRangeControl visibleRangeControl1;
        private MapInfo.Windows.Controls.StyleSampleBitmapButton styleSampleBitmapButtonArea;
        private System.Windows.Forms.GroupBox groupBoxStyleButtons;
        private MapInfo.Windows.Controls.StyleSampleBitmapButton styleSampleBitmapButtonSymbol;
        private MapInfo.Windows.Controls.StyleSampleBitmapButton styleSampleBitmapButtonLine;
        private System.Windows.Forms.GroupBox groupBoxStyleSample;
        private MapInfo.Windows.Controls.StyleSample styleSample1;
        private System.Windows.Forms.Label lblLabels;
        private System.Windows.Forms.Label lblCurrentSetting;
        private System.Windows.Forms.ComboBox cboCurrentSetting;
        private System.Windows.Forms.Button btnChangeLabels;
    }
}

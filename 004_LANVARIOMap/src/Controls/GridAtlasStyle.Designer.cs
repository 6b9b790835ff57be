namespace LANVARIO.Map.Controls
{
	partial class GridAtlasStyle
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.gpbSample = new System.Windows.Forms.GroupBox();
            this.styleSample1 = new MapInfo.Windows.Controls.StyleSample();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.tabFill = new System.Windows.Forms.TabControl();
            this.gpbSample.SuspendLayout();
            this.tabFill.SuspendLayout();
            this.SuspendLayout();
            // 
            // gpbSample
            // 
            this.gpbSample.Controls.Add(this.styleSample1);
            this.gpbSample.Location = new System.Drawing.Point(309, 28);
            this.gpbSample.Name = "gpbSample";
            this.gpbSample.Size = new System.Drawing.Size(122, 111);
            this.gpbSample.TabIndex = 1;
            this.gpbSample.TabStop = false;
            this.gpbSample.Text = "Sample";
            // 
            // styleSample1
            // 
            this.styleSample1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.styleSample1.IgnoreLostFocusEvent = false;
            this.styleSample1.Location = new System.Drawing.Point(3, 16);
            this.styleSample1.Name = "styleSample1";
            this.styleSample1.Size = new System.Drawing.Size(116, 92);
            this.styleSample1.TabIndex = 7;
            this.styleSample1.Text = "styleSample1";
            // 
            // checkBox1
            // 
            this.checkBox1.AutoSize = true;
            this.checkBox1.Location = new System.Drawing.Point(10, 432);
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.Size = new System.Drawing.Size(116, 17);
            this.checkBox1.TabIndex = 2;
            this.checkBox1.Text = "Display Grid Labels";
            this.checkBox1.UseVisualStyleBackColor = true;
            // 
            // tabPage2
            // 
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(278, 384);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "Border";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // tabFill
            // 
            this.tabFill.Controls.Add(this.tabPage2);
            this.tabFill.Location = new System.Drawing.Point(6, 6);
            this.tabFill.Name = "tabFill";
            this.tabFill.SelectedIndex = 0;
            this.tabFill.Size = new System.Drawing.Size(286, 410);
            this.tabFill.TabIndex = 0;
            this.tabFill.Tag = "";
            // 
            // GridAtlasStyle
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.checkBox1);
            this.Controls.Add(this.gpbSample);
            this.Controls.Add(this.tabFill);
            this.Name = "GridAtlasStyle";
            this.Size = new System.Drawing.Size(437, 464);
            this.gpbSample.ResumeLayout(false);
            this.tabFill.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

		}

		#endregion

        private System.Xml.XmlDocument _defaultdoc;
        private System.Xml.XmlDocument _doc;
        private MapInfo.Windows.Controls.LineStyleControl _lineStyleControl;
        private MapInfo.Styles.AreaStyle _areaStyle;
        private System.Windows.Forms.Control[] trackBarValuePickerTranslucency;
        private System.Windows.Forms.TrackBar _trackbarTranslucency;
        private MapInfo.Windows.Controls.ComboBox unitCombobox;
        private System.Windows.Forms.GroupBox gpbSample;
        private System.Windows.Forms.CheckBox checkBox1;
        private MapInfo.Windows.Controls.StyleSample styleSample1;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.TabControl tabFill;
	}
}

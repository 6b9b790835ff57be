namespace LANVARIO.Map.Controls
{
    partial class BranchLocationStyle
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.lblBranchSymbol = new System.Windows.Forms.Label();
            this.lblRadiusDisplay = new System.Windows.Forms.Label();
            this.lblRadiusDisplayColor = new System.Windows.Forms.Label();
            this.styleSampleBitmapButtonSymbol = new MapInfo.Windows.Controls.StyleSampleBitmapButton();
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonSymbol)).BeginInit();
            this.SuspendLayout();
            // 
            // lblBranchSymbol
            // 
            this.lblBranchSymbol.AutoSize = true;
            this.lblBranchSymbol.Location = new System.Drawing.Point(15, 20);
            this.lblBranchSymbol.Name = "lblBranchSymbol";
            this.lblBranchSymbol.Size = new System.Drawing.Size(85, 13);
            this.lblBranchSymbol.TabIndex = 0;
            this.lblBranchSymbol.Text = "Location Symbol";
            // 
            // lblRadiusDisplay
            // 
            this.lblRadiusDisplay.AutoSize = true;
            this.lblRadiusDisplay.Location = new System.Drawing.Point(15, 58);
            this.lblRadiusDisplay.Name = "lblRadiusDisplay";
            this.lblRadiusDisplay.Size = new System.Drawing.Size(80, 13);
            this.lblRadiusDisplay.TabIndex = 1;
            this.lblRadiusDisplay.Text = "Radius Display:";
            // 
            // lblRadiusDisplayColor
            // 
            this.lblRadiusDisplayColor.AutoSize = true;
            this.lblRadiusDisplayColor.BackColor = System.Drawing.Color.Blue;
            this.lblRadiusDisplayColor.Location = new System.Drawing.Point(108, 58);
            this.lblRadiusDisplayColor.MaximumSize = new System.Drawing.Size(20, 20);
            this.lblRadiusDisplayColor.MinimumSize = new System.Drawing.Size(19, 19);
            this.lblRadiusDisplayColor.Name = "lblRadiusDisplayColor";
            this.lblRadiusDisplayColor.Size = new System.Drawing.Size(19, 19);
            this.lblRadiusDisplayColor.TabIndex = 21;
            this.lblRadiusDisplayColor.Click += new System.EventHandler(this.lblRadiusDisplayColor_Click);
            // 
            // styleSampleBitmapButtonSymbol
            // 
            this.styleSampleBitmapButtonSymbol.ButtonType = default(MapInfo.Windows.Controls.CustomBitmapButton.Types);
            this.styleSampleBitmapButtonSymbol.FlatMode = false;
            this.styleSampleBitmapButtonSymbol.Image = null;
            this.styleSampleBitmapButtonSymbol.Location = new System.Drawing.Point(107, 14);
            this.styleSampleBitmapButtonSymbol.Name = "styleSampleBitmapButtonSymbol";
            this.styleSampleBitmapButtonSymbol.PaintFocusRectangle = false;
            this.styleSampleBitmapButtonSymbol.Size = new System.Drawing.Size(29, 27);
            this.styleSampleBitmapButtonSymbol.TabIndex = 23;
            this.styleSampleBitmapButtonSymbol.Toggled = false;
            this.styleSampleBitmapButtonSymbol.Click += new System.EventHandler(this.styleSampleBitmapButtonSymbol_Click);
            // 
            // BranchLocationStyle
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.styleSampleBitmapButtonSymbol);
            this.Controls.Add(this.lblRadiusDisplayColor);
            this.Controls.Add(this.lblRadiusDisplay);
            this.Controls.Add(this.lblBranchSymbol);
            this.Name = "BranchLocationStyle";
            this.Size = new System.Drawing.Size(249, 107);
            ((System.ComponentModel.ISupportInitialize)(this.styleSampleBitmapButtonSymbol)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label lblBranchSymbol;
        private System.Windows.Forms.Label lblRadiusDisplay;
        private System.Windows.Forms.Label lblRadiusDisplayColor;
        private MapInfo.Windows.Controls.StyleSampleBitmapButton styleSampleBitmapButtonSymbol;
    }
}

namespace LANVARIO.Map.Controls
{
    partial class TimeIntervalStyle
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

        private void InitializeComponent()
        {
            this.symbolStyleControl = new MapInfo.Windows.Controls.SymbolStyleControl();
            this.SuspendLayout();
            // 
            // symbolStyleControl
            // 
            this.symbolStyleControl.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.symbolStyleControl.FontNameControlEnabled = true;
            this.symbolStyleControl.Location = new System.Drawing.Point(5, 7);
            this.symbolStyleControl.MinimumSize = new System.Drawing.Size(452, 372);
            this.symbolStyleControl.Name = "symbolStyleControl";
            this.symbolStyleControl.Size = new System.Drawing.Size(452, 372);
            this.symbolStyleControl.TabIndex = 4;
            // 
            // TimeIntervalStyle
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.symbolStyleControl);
            this.Name = "TimeIntervalStyle";
            this.Size = new System.Drawing.Size(464, 387);
            this.ResumeLayout(false);
        }

        #endregion

        private MapInfo.Windows.Controls.SymbolStyleControl symbolStyleControl;
    }
}

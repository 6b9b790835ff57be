namespace LANVARIO.Map.Controls
{
    partial class LabelPreferencesControl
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
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.visibilityTabPage = new System.Windows.Forms.TabPage();
            this.labelSourceVisibilityControl1 = new MapInfo.Windows.Controls.LabelSourceVisibilityControl();
            this.autoLabelTabPage = new System.Windows.Forms.TabPage();
            this.labelSourceAutolabelControl1 = new MapInfo.Windows.Controls.LabelSourceAutolabelControl();
            this.styleTabPage = new System.Windows.Forms.TabPage();
            this.labelSourceStyleControl1 = new MapInfo.Windows.Controls.LabelSourceStyleControl();
            this.positionTabPage = new System.Windows.Forms.TabPage();
            this.labelSourcePositionControl1 = new MapInfo.Windows.Controls.LabelSourcePositionControl();
            this.rulesTabPage = new System.Windows.Forms.TabPage();
            this.labelSourceRulesControl1 = new MapInfo.Windows.Controls.LabelSourceRulesControl();
            this.tabControl1.SuspendLayout();
            this.visibilityTabPage.SuspendLayout();
            this.autoLabelTabPage.SuspendLayout();
            this.styleTabPage.SuspendLayout();
            this.positionTabPage.SuspendLayout();
            this.rulesTabPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.visibilityTabPage);
            this.tabControl1.Controls.Add(this.autoLabelTabPage);
            this.tabControl1.Controls.Add(this.styleTabPage);
            this.tabControl1.Controls.Add(this.positionTabPage);
            this.tabControl1.Controls.Add(this.rulesTabPage);
            this.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl1.Location = new System.Drawing.Point(0, 0);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(323, 255);
            this.tabControl1.TabIndex = 0;
            // 
            // visibilityTabPage
            // 
            this.visibilityTabPage.Controls.Add(this.labelSourceVisibilityControl1);
            this.visibilityTabPage.Location = new System.Drawing.Point(4, 22);
            this.visibilityTabPage.Name = "visibilityTabPage";
            this.visibilityTabPage.Size = new System.Drawing.Size(315, 229);
            this.visibilityTabPage.TabIndex = 0;
            this.visibilityTabPage.Text = "Visibilty";
            this.visibilityTabPage.UseVisualStyleBackColor = true;
            // 
            // labelSourceVisibilityControl1
            // 
            this.labelSourceVisibilityControl1.BackColor = System.Drawing.SystemColors.Control;
            this.labelSourceVisibilityControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSourceVisibilityControl1.Location = new System.Drawing.Point(0, 0);
            this.labelSourceVisibilityControl1.Name = "labelSourceVisibilityControl1";
            this.labelSourceVisibilityControl1.Size = new System.Drawing.Size(315, 229);
            this.labelSourceVisibilityControl1.TabIndex = 0;
            // 
            // autoLabelTabPage
            // 
            this.autoLabelTabPage.Controls.Add(this.labelSourceAutolabelControl1);
            this.autoLabelTabPage.Location = new System.Drawing.Point(4, 22);
            this.autoLabelTabPage.Name = "autoLabelTabPage";
            this.autoLabelTabPage.Size = new System.Drawing.Size(315, 229);
            this.autoLabelTabPage.TabIndex = 1;
            this.autoLabelTabPage.Text = "AutoLabel";
            this.autoLabelTabPage.UseVisualStyleBackColor = true;
            // 
            // labelSourceAutolabelControl1
            // 
            this.labelSourceAutolabelControl1.BackColor = System.Drawing.SystemColors.Control;
            this.labelSourceAutolabelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSourceAutolabelControl1.Location = new System.Drawing.Point(0, 0);
            this.labelSourceAutolabelControl1.Name = "labelSourceAutolabelControl1";
            this.labelSourceAutolabelControl1.ShowHelpText = false;
            this.labelSourceAutolabelControl1.Size = new System.Drawing.Size(315, 229);
            this.labelSourceAutolabelControl1.TabIndex = 0;
            // 
            // styleTabPage
            // 
            this.styleTabPage.Controls.Add(this.labelSourceStyleControl1);
            this.styleTabPage.Location = new System.Drawing.Point(4, 22);
            this.styleTabPage.Name = "styleTabPage";
            this.styleTabPage.Size = new System.Drawing.Size(315, 229);
            this.styleTabPage.TabIndex = 2;
            this.styleTabPage.Text = "Style";
            this.styleTabPage.UseVisualStyleBackColor = true;
            // 
            // labelSourceStyleControl1
            // 
            this.labelSourceStyleControl1.BackColor = System.Drawing.SystemColors.Control;
            this.labelSourceStyleControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSourceStyleControl1.Location = new System.Drawing.Point(0, 0);
            this.labelSourceStyleControl1.Name = "labelSourceStyleControl1";
            this.labelSourceStyleControl1.Size = new System.Drawing.Size(315, 229);
            this.labelSourceStyleControl1.TabIndex = 0;
            // 
            // positionTabPage
            // 
            this.positionTabPage.Controls.Add(this.labelSourcePositionControl1);
            this.positionTabPage.Location = new System.Drawing.Point(4, 22);
            this.positionTabPage.Name = "positionTabPage";
            this.positionTabPage.Size = new System.Drawing.Size(315, 229);
            this.positionTabPage.TabIndex = 3;
            this.positionTabPage.Text = "Position";
            this.positionTabPage.UseVisualStyleBackColor = true;
            // 
            // labelSourcePositionControl1
            // 
            this.labelSourcePositionControl1.BackColor = System.Drawing.SystemColors.Control;
            this.labelSourcePositionControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSourcePositionControl1.Location = new System.Drawing.Point(0, 0);
            this.labelSourcePositionControl1.Name = "labelSourcePositionControl1";
            this.labelSourcePositionControl1.Size = new System.Drawing.Size(315, 229);
            this.labelSourcePositionControl1.TabIndex = 0;
            // 
            // rulesTabPage
            // 
            this.rulesTabPage.Controls.Add(this.labelSourceRulesControl1);
            this.rulesTabPage.Location = new System.Drawing.Point(4, 22);
            this.rulesTabPage.Name = "rulesTabPage";
            this.rulesTabPage.Size = new System.Drawing.Size(315, 229);
            this.rulesTabPage.TabIndex = 4;
            this.rulesTabPage.Text = "Rules";
            this.rulesTabPage.UseVisualStyleBackColor = true;
            // 
            // labelSourceRulesControl1
            // 
            this.labelSourceRulesControl1.BackColor = System.Drawing.SystemColors.Control;
            this.labelSourceRulesControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelSourceRulesControl1.Location = new System.Drawing.Point(0, 0);
            this.labelSourceRulesControl1.Name = "labelSourceRulesControl1";
            this.labelSourceRulesControl1.Size = new System.Drawing.Size(315, 229);
            this.labelSourceRulesControl1.TabIndex = 0;
            // 
            // LabelPreferencesControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "LabelPreferencesControl";
            this.Size = new System.Drawing.Size(323, 255);
            this.tabControl1.ResumeLayout(false);
            this.visibilityTabPage.ResumeLayout(false);
            this.autoLabelTabPage.ResumeLayout(false);
            this.styleTabPage.ResumeLayout(false);
            this.positionTabPage.ResumeLayout(false);
            this.rulesTabPage.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage visibilityTabPage;
        private System.Windows.Forms.TabPage autoLabelTabPage;
        private System.Windows.Forms.TabPage styleTabPage;
        private System.Windows.Forms.TabPage positionTabPage;
        private System.Windows.Forms.TabPage rulesTabPage;
        private MapInfo.Windows.Controls.LabelSourceAutolabelControl labelSourceAutolabelControl1;
        private MapInfo.Windows.Controls.LabelSourceStyleControl labelSourceStyleControl1;
        private MapInfo.Windows.Controls.LabelSourcePositionControl labelSourcePositionControl1;
        private MapInfo.Windows.Controls.LabelSourceRulesControl labelSourceRulesControl1;
        private MapInfo.Windows.Controls.LabelSourceVisibilityControl labelSourceVisibilityControl1;

    }
}

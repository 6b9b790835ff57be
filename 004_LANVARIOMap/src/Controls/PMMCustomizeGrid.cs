/*
 * A small modal dialog that sets how many horizontal and vertical panels the atlas grid has,
 * reading and writing those counts on the shared ThemeManager.Instance.MapControl. The constructor
 * fills both text boxes from the current grid sizes and keeps those strings as fallbacks. Apply
 * parses the boxes, refuses values above 12 or equal to zero, and raises negatives to 1. It then
 * stores the sizes on the map control, rebuilds and redraws the grid, and closes. Cancel clamps
 * the box contents to 1..12 and closes without writing anything to the map control.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using System.Security.AccessControl;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Event data holding a single settable IsOK flag.
    /// </summary>
    public class RefreshedPMMBranchLocationEventArgs : EventArgs
    {
        public RefreshedPMMBranchLocationEventArgs()
        {
        }

        public bool IsOK { get; set; }
    }

    public class PMMCustomizeGrid : Form
    {
        #region fields
        //A D 2235 For fixed properly Atlas Grid
        private string LastHorizontalValue;
        /// <summary>
        /// These two strings hold the grid sizes as text from when the dialog opened;
        /// btnApply_Click puts them back into a box whose entry exceeds 12 and parses them with
        /// Convert.ToInt16.
        /// </summary>
        private string LastVerticalValue;

        /// <summary>
        /// InitializeComponent never assigns this designer container, so it stays null and Dispose
        /// skips it.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Despite its name this is a plain Label that shows the caption Specify Grid Size.
        /// </summary>
        private System.Windows.Forms.Label radioButtonSpecfiyGridSize;
        private System.Windows.Forms.TextBox txtVerticalPanel;
        private System.Windows.Forms.TextBox txtHorizontalPanel;
        private System.Windows.Forms.Label labelHorizontalPanel;
        private System.Windows.Forms.Label labelVerticalPanel;
        private System.Windows.Forms.Button btnApply;
        private System.Windows.Forms.Button btnCancel;
        #endregion

        #region Constructor
        /// <summary>
        /// Class constructor.
        /// </summary>
        public PMMCustomizeGrid()
        {
            // Must run before the lines below, which replace the designer default of 5 in both
            // boxes with the map control's current grid sizes.
            InitializeComponent();
            ShowIcon = false;
            txtVerticalPanel.Text = ThemeManager.Instance.MapControl.VerticalGridSize.ToString();
            txtHorizontalPanel.Text = ThemeManager.Instance.MapControl.HorizontalGridSize.ToString();

            // A D 2235 For fixed properly Atlas Grid
            LastHorizontalValue = txtHorizontalPanel.Text;
            // Captured after the boxes are filled, so the fallbacks equal the sizes in effect when
            // the dialog opened, e.g. 4 and 6 for a 4 x 6 grid.
            LastVerticalValue = txtVerticalPanel.Text;
        }
        #endregion 

        #region Event Handler
        /// <summary>
        /// Normalizes the entered grid size and closes the dialog.
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // An empty box is just reset to 5, and because of the else-if chain the other box is
            // then not checked.
            if (txtHorizontalPanel.Text == string.Empty)
            {
                txtHorizontalPanel.Text = "5";
            }
            else if (txtVerticalPanel.Text == string.Empty)
            {
                txtVerticalPanel.Text = "5";
            }
            else
            {
                int horizontalPanels = 0;
                // TryParse leaves 0 for text that is not an integer, so non-numeric input takes
                // the zero branch.
                int.TryParse(txtHorizontalPanel.Text, out horizontalPanels);
                if (horizontalPanels == 0)
                {
                    txtHorizontalPanel.Focus();
                    txtHorizontalPanel.SelectAll();
                    // Restores the current size, but 0 is also below 1, so the branch further down
                    // then replaces it with 1; e.g. abc ends as 1.
                    txtHorizontalPanel.Text = ThemeManager.Instance.MapControl.HorizontalGridSize.ToString();
                }
                // Clamps to 1..12, e.g. 15 becomes 12 and -3 becomes 1; only the box text changes,
                // and nothing is written to the map control.
                if (horizontalPanels > 12)
                {
                    horizontalPanels = 12;
                    txtHorizontalPanel.Text = "12";
                }
                if (horizontalPanels < 1)
                {
                    horizontalPanels = 1;
                    txtHorizontalPanel.Text = "1";
                }

                int verticalPanels = 0;
                int.TryParse(txtVerticalPanel.Text, out verticalPanels);
                if (verticalPanels == 0)
                {
                    txtVerticalPanel.Focus();
                    txtVerticalPanel.SelectAll();
                    txtVerticalPanel.Text = ThemeManager.Instance.MapControl.VerticalGridSize.ToString();
                }
                if (verticalPanels > 12)
                {
                    verticalPanels = 12;
                    txtVerticalPanel.Text = "12";
                }
                if (verticalPanels < 1)
                {
                    verticalPanels = 1;
                    txtVerticalPanel.Text = "1";
                }
            }
            // Reached on every path, including after an empty box was reset.
            Close();
        }

        /// <summary>
        /// Clicked event for the apply button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnApply_Click(object sender, EventArgs e)
        {
            // Defaults used when either box is empty: that path skips parsing, so the grid is
            // applied as 5 x 5.
            int horizontalvalue = 5;
            int verticalvalue = 5;

            if (txtHorizontalPanel.Text == string.Empty)
            {
                txtHorizontalPanel.Text = "5";
            }
            else if (txtVerticalPanel.Text == string.Empty)
            {
                txtVerticalPanel.Text = "5";
            }
            else
            {
                // Non-integer text parses to 0, and the zero checks below catch it.
                int.TryParse(txtHorizontalPanel.Text, out horizontalvalue);
                int.TryParse(txtVerticalPanel.Text, out verticalvalue);
                // A value over 12 is refused: its box reverts to the opening value, the other box
                // also reverts if it is outside 1..12, and the method returns without touching the
                // map; e.g. 15 x 0 reverts both boxes.
                if (horizontalvalue > 12)
                {
                    MessageBox.Show("The maximum grid size is 12 x 12, please enter a valid value.");
                    horizontalvalue = Convert.ToInt16(LastHorizontalValue);
                    txtHorizontalPanel.Text = LastHorizontalValue;
                    if (verticalvalue > 12 || verticalvalue < 1)
                    {
                        verticalvalue = Convert.ToInt16(LastVerticalValue);
                        txtVerticalPanel.Text = LastVerticalValue;
                    }
                    return;
                }
                else if (verticalvalue > 12)
                {
                    MessageBox.Show("The maximum grid size is 12 x 12, please enter a valid value.");
                    verticalvalue = Convert.ToInt16(LastVerticalValue);
                    txtVerticalPanel.Text = LastVerticalValue;
                    if (horizontalvalue > 12 || horizontalvalue < 1)
                    {
                        horizontalvalue = Convert.ToInt16(LastHorizontalValue);
                        txtHorizontalPanel.Text = LastHorizontalValue;
                    }
                    return;
                }

                // Zero or unparsable text shows a message, puts the current size back in the box
                // and leaves the grid unchanged; negatives are instead raised to 1 and applied,
                // e.g. -4 x 3 applies 1 x 3.
                if (horizontalvalue == 0)
                {
                    MessageBox.Show("Please enter valid number");
                    txtHorizontalPanel.Focus();
                    txtHorizontalPanel.SelectAll();
                    txtHorizontalPanel.Text = ThemeManager.Instance.MapControl.HorizontalGridSize.ToString();
                    return;
                }
                else if (horizontalvalue < 1)
                {
                    horizontalvalue = 1;
                    txtHorizontalPanel.Text = "1";
                }

                if (verticalvalue == 0)
                {
                    MessageBox.Show("Please enter valid number");
                    txtVerticalPanel.Focus();
                    txtVerticalPanel.SelectAll();
                    txtVerticalPanel.Text = ThemeManager.Instance.MapControl.VerticalGridSize.ToString();
                    return;
                }
                else if (verticalvalue < 1)
                {
                    verticalvalue = 1;
                    txtVerticalPanel.Text = "1";
                }
            }
            // The vertical count becomes the atlas mapping's Row and the horizontal count its Col,
            // so 3 horizontal by 2 vertical gives Row 2, Col 3.
            ThemeManager.Instance.MapControl.HorizontalGridSize = horizontalvalue;
            ThemeManager.Instance.MapControl.VerticalGridSize = verticalvalue;

            ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.Row = verticalvalue;
            ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.Col = horizontalvalue;

            //A D 2235 For fixed properly Atlas Grid
            ThemeManager.Instance.MapControl.AddNewGridValues();
            // Passes All, the same text that PMMGridAtlasMaps compares against the Text of its
            // grid list.
            ThemeManager.Instance.MapControl.ReDrawGrid(horizontalvalue, verticalvalue, "All");
            Close();
            ThemeManager.Instance.MapControl.RefreshAltasGridOnMapSizeChange();
        }
        #endregion

        #region Windows Form Designer generated code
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

        /// <summary>
        /// Designer layout: both text boxes start at 5, and the Apply and Cancel buttons are wired
        /// to their click handlers here, so those handlers can only run after this call.
        /// </summary>
        private void InitializeComponent()
        {
            this.radioButtonSpecfiyGridSize = new System.Windows.Forms.Label();
            this.txtVerticalPanel = new System.Windows.Forms.TextBox();
            this.txtHorizontalPanel = new System.Windows.Forms.TextBox();
            this.labelHorizontalPanel = new System.Windows.Forms.Label();
            this.labelVerticalPanel = new System.Windows.Forms.Label();
            this.btnApply = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // radioButtonSpecfiyGridSize
            // 
            this.radioButtonSpecfiyGridSize.AutoSize = true;
            this.radioButtonSpecfiyGridSize.Location = new System.Drawing.Point(21, 25);
            this.radioButtonSpecfiyGridSize.Name = "radioButtonSpecfiyGridSize";
            this.radioButtonSpecfiyGridSize.Size = new System.Drawing.Size(87, 13);
            this.radioButtonSpecfiyGridSize.TabIndex = 0;
            this.radioButtonSpecfiyGridSize.TabStop = true;
            this.radioButtonSpecfiyGridSize.Text = "Specify Grid Size";
            // 
            // txtVerticalPanel
            // 
            this.txtVerticalPanel.Location = new System.Drawing.Point(41, 74);
            this.txtVerticalPanel.Name = "txtVerticalPanel";
            this.txtVerticalPanel.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.txtVerticalPanel.Size = new System.Drawing.Size(44, 20);
            this.txtVerticalPanel.TabIndex = 3;
            this.txtVerticalPanel.Text = "5";
            // 
            // txtHorizontalPanel
            // 
            this.txtHorizontalPanel.Location = new System.Drawing.Point(41, 48);
            this.txtHorizontalPanel.Name = "txtHorizontalPanel";
            this.txtHorizontalPanel.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.txtHorizontalPanel.Size = new System.Drawing.Size(44, 20);
            this.txtHorizontalPanel.TabIndex = 1;
            this.txtHorizontalPanel.Text = "5";
            // 
            // labelHorizontalPanel
            // 
            this.labelHorizontalPanel.AutoSize = true;
            this.labelHorizontalPanel.Location = new System.Drawing.Point(91, 48);
            this.labelHorizontalPanel.Name = "labelHorizontalPanel";
            this.labelHorizontalPanel.Size = new System.Drawing.Size(89, 13);
            this.labelHorizontalPanel.TabIndex = 2;
            this.labelHorizontalPanel.Text = "Horizontal Panels";
            // 
            // labelVerticalPanel
            // 
            this.labelVerticalPanel.AutoSize = true;
            this.labelVerticalPanel.Location = new System.Drawing.Point(91, 77);
            this.labelVerticalPanel.Name = "labelVerticalPanel";
            this.labelVerticalPanel.Size = new System.Drawing.Size(77, 13);
            this.labelVerticalPanel.TabIndex = 4;
            this.labelVerticalPanel.Text = "Vertical Panels";
            // 
            // btnApply
            // 
            this.btnApply.Location = new System.Drawing.Point(41, 100);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 23);
            this.btnApply.TabIndex = 5;
            this.btnApply.Text = "Apply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(122, 100);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 6;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // PMMCustomizeGrid
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(231, 151);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.labelVerticalPanel);
            this.Controls.Add(this.labelHorizontalPanel);
            this.Controls.Add(this.txtHorizontalPanel);
            this.Controls.Add(this.txtVerticalPanel);
            this.Controls.Add(this.radioButtonSpecfiyGridSize);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "PMMCustomizeGrid";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Customize Grid";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}

/*
 * Lets the user choose up to three data labels for the map and how they are shown. Each slot pairs
 * a comboBoxCustomLabel field that shows a variable name with a check box that switches the slot
 * on; there is also a "Display Values Only" switch and an "Aa" text-style preview. The constructor
 * places tree controls from CustomLabelHelper.Instance into this control and fills the slots from
 * the helper's SeletedDataLabel entries 1 to 3. ApplyChanges turns the ticked, non-empty slots
 * into prefix texts or visibility flags keyed 1 to 3, passes them to the helper and stores the
 * check states there. UpdateDataLabelSettings copies those states back into the check boxes.
 */
namespace LANVARIO.Map.Controls
{
    using LANVARIO.Map.Entities;
    using LANVARIO.Map.View;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// The custom data label control.
    /// </summary>
    public partial class CustomLabelControl : UserControl
    {
        /// <summary>
        /// The Selected Data Label Text
        /// </summary>
        public Dictionary<int, string> SeletedDataLabelPrefixText = new Dictionary<int, string>();

        /// <summary>
        /// To Show Selected Variables as data-Label
        /// </summary>
        public Dictionary<int, bool> VisibleDataLabel = new Dictionary<int, bool>();

        /// <summary>
        /// Initializes a new instance of the <see cref="CustomLabelControl" /> class.
        /// </summary>
        public CustomLabelControl()
        {
            // The designer fields must exist before the shared tree controls are added and before
            // the TextLabel setters below use comboBoxCustomLabel and checkBoxCustomLabel fields.
            this.InitializeComponent();

            // Add control to this control
            if (!this.Controls.Contains(CustomLabelHelper.Instance.TreeControlSelectDataLabel1))
            {
                // The tree controls are taken from CustomLabelHelper.Instance rather than created
                // here. A WinForms control has only one parent, so adding one that sits in another
                // container moves it into this control, and the Contains check stops it being
                // added to this collection twice.
                this.Controls.Add(CustomLabelHelper.Instance.TreeControlSelectDataLabel1);
            }

            if (!this.Controls.Contains(CustomLabelHelper.Instance.TreeControlSelectDataLabel2))
            {
                this.Controls.Add(CustomLabelHelper.Instance.TreeControlSelectDataLabel2);
            }

            if (!this.Controls.Contains(CustomLabelHelper.Instance.TreeControlSelectDataLabel3))
            {
                this.Controls.Add(CustomLabelHelper.Instance.TreeControlSelectDataLabel3);
            }

            if (!this.Controls.Contains(CustomLabelHelper.Instance.currentFileMapData))
            {
                this.Controls.Add(CustomLabelHelper.Instance.currentFileMapData);
            }

            // BringToFront draws each shared tree control above the designer's labels and check
            // boxes. The outer control is kept larger than its inner Tree: for the first slot the
            // control is 315 by 210 and the tree 310 by 180.
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.BringToFront();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Width = 315;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Width = 310;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Height = 210;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Height = 180;

            // The second and third trees use the same widths, but each is shorter: the control is
            // 180 then 160 pixels high, with the tree 30 pixels less each time.
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.BringToFront();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Width = 315;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Width = 310;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Height = 180;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Height = 150;

            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.BringToFront();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Width = 315;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Width = 310;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Height = 160;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Height = 130;

            // currentFileMapData is sized 240 by 330 around a 230 by 200 tree; its Apply handler
            // below has an empty body.
            CustomLabelHelper.Instance.currentFileMapData.BringToFront();
            CustomLabelHelper.Instance.currentFileMapData.Width = 240;
            CustomLabelHelper.Instance.currentFileMapData.Tree.Width = 230;
            CustomLabelHelper.Instance.currentFileMapData.Height = 330;
            CustomLabelHelper.Instance.currentFileMapData.Tree.Height = 200;

            // Apply button clicked event handler from CustomLabelHelper class

            // first label
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.ApplyButtonClicked += (sender, e) =>
                {
                    // SelectedNode is null when Apply is pressed with nothing selected, and the
                    // slot then keeps its current text.
                    if (e.Tree.SelectedNode != null)
                    {
                        // The selected node is cast to TriStateTreeNode and its Tag to DemogVars,
                        // and VarName becomes the slot text. Going through TextLabel1 means the
                        // slot's check box is enabled or disabled as well.
                        this.TextLabel1 = ((e.Tree.SelectedNode as TriStateTreeNode).Tag as DemogVars).VarName;
                    }
                };

            // second
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.ApplyButtonClicked += (sender, e) =>
                {
                    if (e.Tree.SelectedNode != null)
                    {
                        // Same rule as the first slot, routed through TextLabel2.
                        this.TextLabel2 = ((e.Tree.SelectedNode as TriStateTreeNode).Tag as DemogVars).VarName;
                    }
                };

            // third
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.ApplyButtonClicked += (sender, e) =>
                {
                    if (e.Tree.SelectedNode != null)
                    {
                        // Same rule as the first slot, routed through TextLabel3.
                        this.TextLabel3 = ((e.Tree.SelectedNode as TriStateTreeNode).Tag as DemogVars).VarName;
                    }
                };

            // Fourth
            CustomLabelHelper.Instance.currentFileMapData.ApplyButtonClicked += (sender, e) =>
                {
                };

            // Set three custom labels if those labels are already exists
            if (CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(1))
            {
                // Restores a variable chosen earlier, read from the helper's SeletedDataLabel,
                // whose keys 1 to 3 match the three slots; a missing key leaves that slot
                // untouched.
                this.TextLabel1 = CustomLabelHelper.Instance.SeletedDataLabel[1].VarName;
            }

            if (CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(2))
            {
                this.TextLabel2 = CustomLabelHelper.Instance.SeletedDataLabel[2].VarName;
            }

            if (CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(3))
            {
                this.TextLabel3 = CustomLabelHelper.Instance.SeletedDataLabel[3].VarName;
            }

            // click event of link label to display text font dlg to create data label settings
            this.linkLabelChangeDisplaySettings.Click += (sender, e) =>
                {
                    // The preview is redrawn only when OpenDataLabelStyleDialog returns true. It
                    // then uses the FontStyle held by the helper's DataLabelTextStyleDlg, not the
                    // DataLabelFont passed in.
                    if (CustomLabelHelper.Instance.OpenDataLabelStyleDialog(
                        CustomLabelHelper.Instance.DataLabelFont,
                        DataLabelApplyPrefrence.Default))
                    {
                        MapInfo.Styles.TextStyle textStyle = new MapInfo.Styles.TextStyle(CustomLabelHelper.Instance.DataLabelTextStyleDlg.FontStyle);
                        // ApplySymbol draws "Aa" centred with normal spacing in the new style, so
                        // the preview matches the style just chosen.
                        this.lblCurrentDispalyStyle.ApplySymbol(textStyle, "Aa", 0, MapInfo.Text.Alignment.Center, MapInfo.Text.Spacing.Normal);
                    }
                };
        }

        /// <summary>
        /// Sets the first data label text.
        /// </summary>
        /// <value>The first data label text.</value>
        public string TextLabel1
        {
            set
            {
                this.comboBoxCustomLabel1.Text = value;
                // A disabled check box cannot be ticked by the user, so a slot can only be
                // switched on once it holds a variable name. A check box that was already ticked
                // keeps that state even when it is disabled.
                if (this.comboBoxCustomLabel1.Text != string.Empty)
                {
                    this.checkBoxCustomLabel1.Enabled = true;
                }
                else
                {
                    this.checkBoxCustomLabel1.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Sets the second data label text.
        /// </summary>
        /// <value>The second data label text.</value>
        public string TextLabel2
        {
            set
            {
                // Same enable rule as TextLabel1, for the second slot.
                this.comboBoxCustomLabel2.Text = value;
                if (this.comboBoxCustomLabel2.Text != string.Empty)
                {
                    this.checkBoxCustomLabel2.Enabled = true;
                }
                else
                {
                    this.checkBoxCustomLabel2.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Sets the third data label text.
        /// </summary>
        /// <value>The third data label text.</value>
        public string TextLabel3
        {
            set
            {
                // Same enable rule as TextLabel1, for the third slot.
                this.comboBoxCustomLabel3.Text = value;
                if (this.comboBoxCustomLabel3.Text != string.Empty)
                {
                    this.checkBoxCustomLabel3.Enabled = true;
                }
                else
                {
                    this.checkBoxCustomLabel3.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Apply Data Label Changes
        /// </summary>
        public void ApplyChanges()
        {
            // Clear data before use
            this.SeletedDataLabelPrefixText.Clear();
            // Both dictionaries are rebuilt on every call, so slots unticked since the last apply
            // drop out. Without the Clear, Add would also throw on a key left over from the
            // previous call.
            this.VisibleDataLabel.Clear();

            // The two modes send different data. With Display Values Only unticked, each ticked,
            // non-empty slot sends its text as a prefix; with it ticked, each such slot sends only
            // a true flag. For example, if slots 1 and 3 are ticked and named and slot 2 is ticked
            // but empty, prefix mode passes {1: name1, 3: name3}.
            if (!this.checkBoxDisplayValuesOnly.Checked)
            {
                if (this.checkBoxCustomLabel1.Checked && !string.IsNullOrEmpty(this.comboBoxCustomLabel1.Text))
                {
                    this.SeletedDataLabelPrefixText.Add(1, this.comboBoxCustomLabel1.Text);
                }

                if (this.checkBoxCustomLabel2.Checked && !string.IsNullOrEmpty(this.comboBoxCustomLabel2.Text))
                {
                    this.SeletedDataLabelPrefixText.Add(2, this.comboBoxCustomLabel2.Text);
                }

                if (this.checkBoxCustomLabel3.Checked && !string.IsNullOrEmpty(this.comboBoxCustomLabel3.Text))
                {
                    this.SeletedDataLabelPrefixText.Add(3, this.comboBoxCustomLabel3.Text);
                }

                // The visibility argument is null here, so the helper receives exactly one of the
                // two dictionaries on each call.
                CustomLabelHelper.Instance.CreateDataLable(this.SeletedDataLabelPrefixText, null);
            }
            else
            {
                if (this.checkBoxCustomLabel1.Checked && !string.IsNullOrEmpty(this.comboBoxCustomLabel1.Text))
                {
                    this.VisibleDataLabel.Add(1, true);
                }

                if (this.checkBoxCustomLabel2.Checked && !string.IsNullOrEmpty(this.comboBoxCustomLabel2.Text))
                {
                    this.VisibleDataLabel.Add(2, true);
                }

                if (this.checkBoxCustomLabel3.Checked && !string.IsNullOrEmpty(this.comboBoxCustomLabel3.Text))
                {
                    this.VisibleDataLabel.Add(3, true);
                }

                // In values-only mode the prefix argument is null, and the keys show which slots
                // are visible.
                CustomLabelHelper.Instance.CreateDataLable(null, this.VisibleDataLabel);
            }

            // The raw check states are stored even for empty slots, unlike the dictionaries above.
            // UpdateDataLabelSettings later reads these four flags back.
            CustomLabelHelper.Instance.IsFirstlabelVisible = this.checkBoxCustomLabel1.Checked;
            CustomLabelHelper.Instance.IsSecondlabelVisible = this.checkBoxCustomLabel2.Checked;
            CustomLabelHelper.Instance.IsThirdlabelVisible = this.checkBoxCustomLabel3.Checked;
            CustomLabelHelper.Instance.IsDisplayValueVisible = this.checkBoxDisplayValuesOnly.Checked;
        }

        /// <summary>
        /// Update Data Labels Settings
        /// </summary>
        public void UpdateDataLabelSettings()
        {
            // Copies the four flags stored by the last ApplyChanges into the check boxes. This
            // runs on Load and again from the dialog's OK handler, so the control shows the last
            // applied state.
            this.checkBoxCustomLabel1.Checked = CustomLabelHelper.Instance.IsFirstlabelVisible;
            this.checkBoxCustomLabel2.Checked = CustomLabelHelper.Instance.IsSecondlabelVisible;
            this.checkBoxCustomLabel3.Checked = CustomLabelHelper.Instance.IsThirdlabelVisible;
            this.checkBoxDisplayValuesOnly.Checked = CustomLabelHelper.Instance.IsDisplayValueVisible;
        }

        /// <summary>
        /// The custom label control load method
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">event args</param>
        private void CustomLabelControl_Load(object sender, EventArgs e)
        {
            MapInfo.Styles.TextStyle textStyle = null;
            if (CustomLabelHelper.Instance.DataLabelTextStyleDlg != null)
            {
                // The preview sample is built from the helper's current DataLabelFont.
                textStyle = new MapInfo.Styles.TextStyle(CustomLabelHelper.Instance.DataLabelFont);
            }
            else
            {
                textStyle = new MapInfo.Styles.TextStyle(CustomLabelHelper.Instance.DataLabelFont);
            }

            // Resizes the sample from the designer's 22 by 13 to 20 by 30 before the style is
            // drawn into it.
            this.lblCurrentDispalyStyle.Size = new Size(20, 30);

            this.lblCurrentDispalyStyle.ApplySymbol(textStyle, "Aa", 0, MapInfo.Text.Alignment.Center, MapInfo.Text.Spacing.Normal);

            // Runs last, once the child controls exist, so the check boxes show the flags saved by
            // the previous apply rather than the designer defaults.
            this.UpdateDataLabelSettings();
        }
    }
}

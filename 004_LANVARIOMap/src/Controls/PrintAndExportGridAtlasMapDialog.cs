/*
 * Runs a modal picker that moves grid atlas panel names between an available list and a selected
 * list, then reports whether the user chose Print or Export. The constructor fills the available
 * list with "Base Map" plus the map control's grid names and moves "Base Map" to the selected side
 * at once. Each move copies names with the duplicate-skipping add helpers, removes them from the
 * source list, resorts both lists with AlphaNumericSorter, pins "Base Map" to the top and rebuilds
 * SelectedGridsForPrint. Callers read DialogType and SelectedGridsForPrint after an OK result.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Controls
{
    public class PrintAndExportGridAtlasMapDialog : Form
    {
        /// <summary>
        /// Rebuilt from scratch by ReArrangeThePrintList after each move, with one entry per
        /// selected name in displayed order, "Base Map" first, and only GridName set.
        /// </summary>
        public List<GridAtlasSelectedMaps> SelectedGridsForPrint = new List<GridAtlasSelectedMaps>();

        public PrintAndExportGridAtlasMapDialog()
        {
            InitializeComponent();
            this.ShowIcon = false;

            ToolTip t = new ToolTip();
            t.SetToolTip(this.btnLeftOne, "Select Single");
            t.SetToolTip(this.btnLeftAll, "Select All");
            t.SetToolTip(this.btnRightAll, "Unselect All");
            t.SetToolTip(this.btnRightOne, "Unselect Single");
            // The available list allows MultiExtended selection, so this handler fills in Shift
            // ranges.
            treeViewAvailableDataLayers.SelectedIndexChanged += new EventHandler(treeViewAvailableDataLayers_SelectedIndexChanged);
            // Order matters: the list must be filled before SelectBaseMapLayer selects index 0,
            // which is "Base Map" at that point.
            this.FillAvailableGrids();
            this.SelectBaseMapLayer();
        }


        private void treeViewAvailableDataLayers_SelectedIndexChanged(object sender, EventArgs e)
        {
            // With Shift held and several items selected, every index from the first selected up
            // to the one before the last is selected too, so gaps inside the range are filled; the
            // last index is already selected.
            if (Control.ModifierKeys == Keys.Shift)
            {
                if (treeViewAvailableDataLayers.SelectedIndices.Count > 1)
                {
                    int firstIndex = treeViewAvailableDataLayers.SelectedIndices[0];
                    int lastIndex = treeViewAvailableDataLayers.SelectedIndices[treeViewAvailableDataLayers.SelectedIndices.Count - 1];

                    // Detached during the loop because each SetSelected call raises
                    // SelectedIndexChanged again, which would re-enter this handler for every
                    // index.
                    treeViewAvailableDataLayers.SelectedIndexChanged -= new EventHandler(treeViewAvailableDataLayers_SelectedIndexChanged);
                    for (int i = firstIndex; i < lastIndex; i++)
                    {
                        this.treeViewAvailableDataLayers.SetSelected(i, true);
                    }
                    treeViewAvailableDataLayers.SelectedIndexChanged += new EventHandler(treeViewAvailableDataLayers_SelectedIndexChanged);
                }
            }
        }

       
        private void FillAvailableGrids()
        {
            try
            {

                treeViewAvailableDataLayers.Items.Clear();

                // Base Map is always listed so that it can be selected by default
                treeViewAvailableDataLayers.Items.Add("Base Map");
                // An entry named "all" in any letter case is left out of the list.
                List<GridAtlasSelectedMaps> grids = ThemeManager.Instance.MapControl.GetGridAtlasMapsGrids();
                foreach (GridAtlasSelectedMaps item in grids)
                {
                    if (!item.GridName.ToLower().Equals("all"))
                        treeViewAvailableDataLayers.Items.Add(item.GridName);
                }
            }
            catch (Exception e)
            {
                // Failures go to the Enterprise Library policy named "ExceptionPolicy"; the list
                // keeps whatever was added before the failure.
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }


        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            try
            {
                this.DialogResult = DialogResult.Cancel;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Close runs in finally so the dialog closes even if setting the result throws.
                this.Close();
            }
        }

        private void ButtonExport_Click(object sender, EventArgs e)
        {
            try
            {
                // "Base Map" is selected from the start, so this check fails only after the user
                // moved every name back.
                if (this.listBoxSelectedDataLayers.Items.Count > 0)
                {
                    // DialogType is set before DialogResult so the caller can read it once the
                    // dialog returns.
                    this.DialogType = PrintExportGridAtlasType.Export;
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
                else
                {
                    MessageBox.Show("Please select at least one Panel for exporting.", "Export Warning", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        private void ButtonPrint_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.listBoxSelectedDataLayers.Items.Count > 0)
                {
                    // Clears the static flag on MapControl before closing; the export path leaves
                    // it unchanged.
                    MapControl.IsMainPrint = false;
                    this.DialogType = PrintExportGridAtlasType.Print;
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
                else
                {
                    MessageBox.Show("Please select at least one Panel for printing.", "Print Warning", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        public PrintExportGridAtlasType DialogType { get; set; }

      

        /// <summary>
        /// With selectAll true every available name is copied; otherwise the selected indices are
        /// used, and for a single selection SelectedIndex must not be -1, which ButtonLeftOne_Click
        /// checks before calling.
        /// </summary>
        public void SelectAllCheckedItems(bool selectAll)
        {
            // Select all available items
            if (selectAll)
            {
                for (int i = 0; i < treeViewAvailableDataLayers.Items.Count; i++)
                {
                    AddToListView(treeViewAvailableDataLayers.Items[i]);
                }
            }
            else
            {
                if (treeViewAvailableDataLayers.SelectedItems.Count > 1)
                {
                    foreach (int index in treeViewAvailableDataLayers.SelectedIndices)
                    {
                        AddToListView(treeViewAvailableDataLayers.Items[index]);
                    }
                }
                else
                {
                    object obItem = treeViewAvailableDataLayers.Items[treeViewAvailableDataLayers.SelectedIndex];
                    this.AddToListView(obItem);
                }
            }
            // remove the selected items from the Available list
            foreach (object item in this.listBoxSelectedDataLayers.Items)
            {
                // Removes from the available list every name now on the selected side, including
                // names moved earlier.
                this.treeViewAvailableDataLayers.Items.Remove(item);
            }

            // Refreshes the remove buttons and resorts the available list; sender and args are
            // null here.
            this.ListBoxSelectedDataLayers_SelectedIndexChanged(null, null);
        }

        /// <summary>
        /// The selected list uses single selection, so the false branch moves only the item at
        /// SelectedIndex, which must not be -1; ButtonRightOne_Click checks this first.
        /// </summary>
        public void DeSelectAllCheckedItems(bool selectAll)
        {
            if (selectAll)
            {
                for (int i = 0; i < listBoxSelectedDataLayers.Items.Count; i++)
                {
                    this.AddToDeListView(listBoxSelectedDataLayers.Items[i]);
                }
            }
            else
            {
                object obItem = listBoxSelectedDataLayers.Items[listBoxSelectedDataLayers.SelectedIndex];
                this.AddToDeListView(obItem);
            }

            // Removes from the selected list every name now present in the available list; with
            // selectAll true every selected name was copied, so this empties it, "Base Map"
            // included.
            for (int i = 0; i < treeViewAvailableDataLayers.Items.Count; i++)
            {
                this.listBoxSelectedDataLayers.Items.Remove(this.treeViewAvailableDataLayers.Items[i]);
            }

            if (selectAll)
            {
                if (this.listBoxSelectedDataLayers.Items.Count > 0)
                {
                    this.listBoxSelectedDataLayers.Items.RemoveAt(0);
                }
            }

            this.ListBoxSelectedDataLayers_SelectedIndexChanged(null, null);
        }

        /// <summary>
        /// Added to view the deselected items
        /// </summary>
        /// <param name="item"></param>
        private void AddToDeListView(object item)
        {

            if (!this.treeViewAvailableDataLayers.Items.Contains(item))
            {
                this.treeViewAvailableDataLayers.Items.Add(item);
            }
        }

        /// <summary>
        /// Added to view the selected items
        /// </summary>
        /// <param name="item"></param>
        private void AddToListView(object item)
        {

            if (!this.listBoxSelectedDataLayers.Items.Contains(item))
            {
                this.listBoxSelectedDataLayers.Items.Add(item);
            }
        }

        /// <summary>
        /// Selects the Base Map grid by default
        /// </summary>
        private void SelectBaseMapLayer()
        {
            // "Base Map" is at index 0 here because FillAvailableGrids adds it first and nothing
            // has been sorted yet.
            treeViewAvailableDataLayers.SelectedIndex = 0;
            this.ButtonLeftOne_Click(null, null);
        }

        private void ButtonLeftOne_Click(object sender, EventArgs e)
        {
            // Nothing happens when no available item is selected, which avoids indexing with -1 in
            // SelectAllCheckedItems.
            if (this.treeViewAvailableDataLayers.SelectedIndex != -1)
            {
                this.SelectAllCheckedItems(false);
                this.ListBoxSelectedDataLayers_SelectedIndexChanged(sender, e);
                this.ReArrangeThePrintList();
            }
        }

        private void ReArrangeThePrintList()
        {
            // Sort the items in the selected list alphanumerically
            string[] availableList = new string[this.listBoxSelectedDataLayers.Items.Count];
            // Copying into a string array works because every item added to these lists is a
            // string.
            this.listBoxSelectedDataLayers.Items.CopyTo(availableList, 0);
            Array.Sort(availableList, new AlphaNumericSorter());
            this.listBoxSelectedDataLayers.Items.Clear();
            this.listBoxSelectedDataLayers.Items.AddRange(availableList);

            // Move "Base Map" to the top
            int selectedItem = this.listBoxSelectedDataLayers.FindString("Base Map", 0);
            // FindString matches by prefix, ignoring case, and returns -1 when no item matches.
            if (selectedItem > -1)
            {
                this.Swap(true, selectedItem, this.listBoxSelectedDataLayers);
            }
            // The print list is rebuilt after sorting so its order matches the list the user sees.
            SelectedGridsForPrint.Clear();
            foreach (object item in this.listBoxSelectedDataLayers.Items)
            {
                GridAtlasSelectedMaps g = new GridAtlasSelectedMaps();
                g.GridName = item.ToString();
                SelectedGridsForPrint.Add(g);
            }
        }

        /// <summary>
        /// Wired to the selected list's SelectedIndexChanged and also called directly after each
        /// move to keep the available side sorted.
        /// </summary>
        private void ListBoxSelectedDataLayers_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.listBoxSelectedDataLayers.Items.Count > 0)
            {
                this.btnRightAll.Enabled = true;
                this.btnRightOne.Enabled = true;
            }
            else
            {
                this.btnRightAll.Enabled = false;
                this.btnRightOne.Enabled = false;
            }

            // Sort the items in the Available list alphanumerically
            string[] availableList = new string[this.treeViewAvailableDataLayers.Items.Count];
            this.treeViewAvailableDataLayers.Items.CopyTo(availableList, 0);
            Array.Sort(availableList, new AlphaNumericSorter());
            this.treeViewAvailableDataLayers.Items.Clear();
            this.treeViewAvailableDataLayers.Items.AddRange(availableList);

            // Move "Base Map" to the top
            int avItem = this.treeViewAvailableDataLayers.FindString("Base Map", 0);
            if (avItem > -1)
            {
                this.Swap(true, avItem, this.treeViewAvailableDataLayers);
            }
        }

        /// <summary>
        /// Moves the item at the given index to the top of the list, shifting the items before it down
        /// </summary>
        private void Swap(bool isUp, int index, ListBox treeViewAvailableDataLayers)
        {
            // Example: with items [A, B, Base Map, C] and index 2, the loop sets index 2 to B and
            // index 1 to A, then index 0 gets Base Map, giving [Base Map, A, B, C].
            object item = treeViewAvailableDataLayers.Items[index];
            for (; index > 0; index--)
            {
                treeViewAvailableDataLayers.Items[index] = treeViewAvailableDataLayers.Items[index - 1];
            }
            // After the loop index is 0, so the saved item lands at the top.
            treeViewAvailableDataLayers.Items[index] = item;
        }

        private void ButtonLeftAll_Click(object sender, EventArgs e)
        {
            // Everything available moves over, then the print list is resorted and rebuilt.
            this.SelectAllCheckedItems(true);
            this.ReArrangeThePrintList();
        }

        private void ButtonRightAll_Click(object sender, EventArgs e)
        {
            // Moves every name back, "Base Map" included, so Print and Export show their warning
            // until something is selected again.
            this.DeSelectAllCheckedItems(true);
            this.ReArrangeThePrintList();
        }

        private void ButtonRightOne_Click(object sender, EventArgs e)
        {
            if (this.listBoxSelectedDataLayers.SelectedIndex != -1)
            {
                this.DeSelectAllCheckedItems(false);
            }
            // Runs even when nothing was selected, so SelectedGridsForPrint is rebuilt either way.
            this.ReArrangeThePrintList();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only on an explicit Dispose, not from the finalizer
            // path.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Places the two 250-pixel lists side by side with the four move buttons between them and
        /// Print, Export and Cancel below.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(PrintAndExportGridAtlasMapDialog));
            this.btnRightOne = new Button();
            this.btnRightAll = new Button();
            this.btnLeftAll = new Button();
            this.imageList1 = new ImageList(this.components);
            this.btnLeftOne = new Button();
            this.lblSelectedDataLayers = new Label();
            this.listBoxSelectedDataLayers = new ListBox();
            this.lblAvailableDataLayers = new Label();
            this.treeViewAvailableDataLayers = new ListBox();
            this.btnExport = new Button();
            this.btCancel = new Button();
            this.btnPrint = new Button();
            this.SuspendLayout();
            // 
            // btnRightOne
            // 
            this.btnRightOne.Location = new Point(275, 163);
            this.btnRightOne.Name = "btnRightOne";
            this.btnRightOne.Size = new Size(75, 23);
            this.btnRightOne.TabIndex = 28;
            this.btnRightOne.Text = "<";
            this.btnRightOne.UseVisualStyleBackColor = true;
            this.btnRightOne.Click += new EventHandler(this.ButtonRightOne_Click);
            // 
            // btnRightAll
            // 
            this.btnRightAll.Location = new Point(275, 134);
            this.btnRightAll.Name = "btnRightAll";
            this.btnRightAll.Size = new Size(75, 23);
            this.btnRightAll.TabIndex = 27;
            this.btnRightAll.Text = "<<";
            this.btnRightAll.UseVisualStyleBackColor = true;
            this.btnRightAll.Click += new EventHandler(this.ButtonRightAll_Click);
            // 
            // btnLeftAll
            // 
            this.btnLeftAll.Location = new Point(275, 105);
            this.btnLeftAll.Name = "btnLeftAll";
            this.btnLeftAll.Size = new Size(75, 23);
            this.btnLeftAll.TabIndex = 26;
            this.btnLeftAll.Text = ">>";
            this.btnLeftAll.UseVisualStyleBackColor = true;
            this.btnLeftAll.Click += new EventHandler(this.ButtonLeftAll_Click);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = (ImageListStreamer)resources.GetObject("imageList1.ImageStream");
            this.imageList1.TransparentColor = Color.Fuchsia;
            this.imageList1.Images.SetKeyName(0, "folder.gif");
            this.imageList1.Images.SetKeyName(1, "folder-open.gif");
            this.imageList1.Images.SetKeyName(2, "file_icon.gif");
            this.imageList1.Images.SetKeyName(3, "file.jpg");
            this.imageList1.Images.SetKeyName(4, "checkbox-calc.gif");
            this.imageList1.Images.SetKeyName(5, "checkbox-off.gif");
            this.imageList1.Images.SetKeyName(6, "checkbox-on.gif");
            this.imageList1.Images.SetKeyName(7, "images.jpg");
            this.imageList1.Images.SetKeyName(8, "radiobutton.jpg");
            this.imageList1.Images.SetKeyName(9, "RadioButton.png");
            this.imageList1.Images.SetKeyName(10, "checkboxoff.gif");
            // 
            // btnLeftOne
            // 
            this.btnLeftOne.Location = new Point(275, 76);
            this.btnLeftOne.Name = "btnLeftOne";
            this.btnLeftOne.Size = new Size(75, 23);
            this.btnLeftOne.TabIndex = 25;
            this.btnLeftOne.Text = ">";
            this.btnLeftOne.UseVisualStyleBackColor = true;
            this.btnLeftOne.Click += new EventHandler(this.ButtonLeftOne_Click);
            // 
            // lblSelectedDataLayers
            // 
            this.lblSelectedDataLayers.AutoSize = true;
            this.lblSelectedDataLayers.Location = new Point(359, 9);
            this.lblSelectedDataLayers.Name = "lblSelectedDataLayers";
            this.lblSelectedDataLayers.Size = new Size(90, 13);
            this.lblSelectedDataLayers.TabIndex = 24;
            this.lblSelectedDataLayers.Text = "Selected Panels :";
            // 
            // listBoxSelectedDataLayers
            // 
            this.listBoxSelectedDataLayers.FormattingEnabled = true;
            this.listBoxSelectedDataLayers.Location = new Point(362, 25);
            this.listBoxSelectedDataLayers.Name = "listBoxSelectedDataLayers";
            this.listBoxSelectedDataLayers.Size = new Size(250, 238);
            this.listBoxSelectedDataLayers.TabIndex = 23;
            this.listBoxSelectedDataLayers.SelectedIndexChanged += new EventHandler(this.ListBoxSelectedDataLayers_SelectedIndexChanged);
            // 
            // lblAvailableDataLayers
            // 
            this.lblAvailableDataLayers.AutoSize = true;
            this.lblAvailableDataLayers.Location = new Point(12, 9);
            this.lblAvailableDataLayers.Name = "lblAvailableDataLayers";
            this.lblAvailableDataLayers.Size = new Size(94, 13);
            this.lblAvailableDataLayers.TabIndex = 22;
            this.lblAvailableDataLayers.Text = "Available Panels : ";
            // 
            // treeViewAvailableDataLayers
            // 
            this.treeViewAvailableDataLayers.Location = new Point(12, 25);
            this.treeViewAvailableDataLayers.Name = "treeViewAvailableDataLayers";
            this.treeViewAvailableDataLayers.SelectionMode = SelectionMode.MultiExtended;
            this.treeViewAvailableDataLayers.Size = new Size(250, 238);
            this.treeViewAvailableDataLayers.TabIndex = 21;
            // 
            // btnExport
            // 
            this.btnExport.Location = new Point(287, 294);
            this.btnExport.Name = "btnExport";
            this.btnExport.Size = new Size(75, 23);
            this.btnExport.TabIndex = 31;
            this.btnExport.Text = "Export";
            this.btnExport.UseVisualStyleBackColor = true;
            this.btnExport.Click += new EventHandler(this.ButtonExport_Click);
            // 
            // btCancel
            // 
            this.btCancel.Location = new Point(374, 294);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new Size(75, 23);
            this.btCancel.TabIndex = 30;
            this.btCancel.Text = "Cancel";
            this.btCancel.UseVisualStyleBackColor = true;
            this.btCancel.Click += new EventHandler(this.ButtonCancel_Click);
            // 
            // btnPrint
            // 
            this.btnPrint.Location = new Point(199, 294);
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new Size(75, 23);
            this.btnPrint.TabIndex = 29;
            this.btnPrint.Text = "Print";
            this.btnPrint.UseVisualStyleBackColor = true;
            this.btnPrint.Click += new EventHandler(this.ButtonPrint_Click);
            // 
            // PrintAndExportGridAtlasMapDialog
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(625, 326);
            this.Controls.Add(this.btnRightOne);
            this.Controls.Add(this.btnRightAll);
            this.Controls.Add(this.btnLeftAll);
            this.Controls.Add(this.btnLeftOne);
            this.Controls.Add(this.lblSelectedDataLayers);
            this.Controls.Add(this.listBoxSelectedDataLayers);
            this.Controls.Add(this.lblAvailableDataLayers);
            this.Controls.Add(this.treeViewAvailableDataLayers);
            this.Controls.Add(this.btnExport);
            this.Controls.Add(this.btCancel);
            this.Controls.Add(this.btnPrint);
            this.Name = "PrintAndExportGridAtlasMapDialog";
            this.Text = "Select Panels";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private IContainer components;
        private Button btnRightOne;
        private Button btnRightAll;
        private Button btnLeftAll;
        private ImageList imageList1;
        private Button btnLeftOne;
        private Label lblSelectedDataLayers;
        private ListBox listBoxSelectedDataLayers;
        private Label lblAvailableDataLayers;
        /// <summary>
        /// This ListBox holds the available names and uses MultiExtended selection.
        /// </summary>
        private ListBox treeViewAvailableDataLayers;
        private Button btnExport;
        private Button btCancel;
        private Button btnPrint;
    }
}

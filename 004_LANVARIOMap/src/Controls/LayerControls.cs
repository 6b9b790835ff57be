/*
 * Runs a dialog that lets the user reorder, add and remove layers of a MapInfo map owned by a
 * MapControl, and holds the reorder and removals until OK is pressed. Load fills the list box with
 * display names, LookupTable maps each name to a layer alias, and CloneMap copies the live map. Up
 * and Down move a list item and the matching clone layer together. Add puts a disabled layer into
 * the live map at once and records it as recent, while Remove only queues its alias. OK makes the
 * live layer order match the clone, drops queued layers with their label sources, refreshes
 * ThemeManager's stored indexes and enables the new layers; Cancel takes the new layers back out.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using System.Collections.Generic;
using System.Linq.Expressions;
using Label = System.Windows.Forms.Label;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Dialog holding the staged state described above; its event handlers wrap their work in a try
    /// that passes exceptions to the "ExceptionPolicy" exception policy.
    /// </summary>
    public class LayerControls : Form
    {
        #region Variable Declaration
        /// <summary>
        /// Table opened by the most recent add; each add overwrites it.
        /// </summary>
        MapInfo.Data.Table LayerTable;
        /// <summary>
        /// Layer built on LayerTable by the most recent add; it goes into the live map disabled and
        /// only OK enables it.
        /// </summary>
        FeatureLayer NewlayerOnClone;
        /// <summary>
        /// Working copy of the live map. Up and Down reorder only this copy, and OK moves live
        /// layers to match it. It is re-taken on load and after every add, keeping earlier moves.
        /// </summary>
        MapInfo.Mapping.Map CloneMap;
        #endregion

        #region Component Initialization

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;
        /// <summary>
        /// To Keep track of Recent Added Layers
        /// </summary>
        Dictionary<string, string> RecentAddedLayers_LookupTable = new Dictionary<string, string>();
        /// <summary>
        /// Display name to alias for layers queued by Remove; OK removes each alias from the live
        /// map, then clears this.
        /// </summary>
        Dictionary<string, string> RemoveLayers_LookupTable = new Dictionary<string, string>();
        /// <summary>
        /// Display name to layer alias for each layer Load visits except the current LAR file
        /// layer, plus layers added here. Up, Down and Remove translate list text through it. Some
        /// hidden layers get an entry with no list item.
        /// </summary>
        Dictionary<string, string> LookupTable = new Dictionary<string, string>();
        #endregion
        /// <summary>
        /// Control whose Map.Map is the live map that Add, OK and Cancel change; set once by the
        /// constructor.
        /// </summary>
        private MapControl MapControl { get; set; }

        /// <summary>
        /// Initialization the LayerControls Class.
        /// </summary>
        public LayerControls(MapControl map)
        {
            // Controls must exist before the height is read from btnCancel; with the designer's Y
            // of 350 the form becomes 430 pixels high.
            InitializeComponent();
            this.MapControl = map;
            this.Height = btnCancel.Location.Y + 80;
        }

        #region Component Events

        /// <summary>
        /// After the add, re-runs the selection handler so Up, Down and Remove match the new list.
        /// </summary>
        private void btnAddDataLayers_Click(object sender, EventArgs e)
        {
            try
            {
                OpenTabFile();
                lstbxLayerList_SelectedIndexChanged(sender, e);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Opens a MapInfo table chosen by the user, appends it to the live map as a disabled
        /// layer, re-takes the clone and lists the new layer by alias. Exceptions here are not
        /// caught locally and reach the Add handler's catch.
        /// </summary>
        private void OpenTabFile()
        {
            // show open file dialog
            OpenFileDialog openFileDialogNT = new OpenFileDialog();
            openFileDialogNT.InitialDirectory = MapControl.MapDataPath;
            openFileDialogNT.Filter = "Mapinfo Tables (*.TAB)|*.TAB";

            // Cancelling the file dialog ends the add with no change.
            if (openFileDialogNT.ShowDialog() == DialogResult.OK)
            {
                int index = 0;
                int index1 = 0;

                // The comparison ignores case, so a name ending in lower-case ".tab" is accepted
                // as well.
                if (openFileDialogNT.FileName.EndsWith(".TAB", StringComparison.OrdinalIgnoreCase))
                {
                    #region Open TAB Layer 
                    // load a base table to the catalog
                    LayerTable = Session.Current.Catalog.OpenTable(openFileDialogNT.FileName);

                    // create the feature Layer
                    NewlayerOnClone = new FeatureLayer(LayerTable);
                    // Kept disabled so the layer stays hidden until OK enables it through
                    // RecentAddedLayers_LookupTable; Cancel removes it instead.
                    NewlayerOnClone.Enabled = false;

                    // Inserting at Count places the layer after all current layers.
                    index = this.MapControl.Map.Map.Layers.Count;
                    MapControl.Map.Map.Layers.Insert(index, NewlayerOnClone);

                    // Each label layer named "Labels" gets a label source for the new table at
                    // position 0, with its labels switched off.
                    foreach (LabelLayer lay in MapControl.Map.Map.Layers.GetMapLayerEnumerator(new FilterByLayerType(LayerType.Label)))
                    {
                        if (lay != null && lay.Name == "Labels")
                        {
                            LabelSource labelSource = new LabelSource(NewlayerOnClone.Table, NewlayerOnClone.Alias, NewlayerOnClone.Alias);
                            labelSource.DefaultLabelProperties.Visibility.Enabled = false;

                            index1 = 0;
                            lay.Sources.Insert(index1, labelSource);
                        }
                    }
                    #endregion

                    MapInfo.Mapping.Map previousClone = CloneMap;
                    // The clone is re-taken so it contains the new layer; the fresh copy follows
                    // live order, which is why earlier Up and Down moves are replayed below.
                    CloneMap = (MapInfo.Mapping.Map)MapControl.Map.Map.Clone();
                    // Carry over any Up and Down moves already made on the previous clone.
                    if (previousClone != null)
                    {
                        // Each alias goes back to its slot in the old clone. Example: old clone
                        // [B,A,C], live [A,B,C,N]; the new clone [A,B,C,N] moves B from 1 to 0
                        // giving [B,A,C,N], and A and C already match. N, absent from the old
                        // clone, stays last.
                        for (int i = 0; i < previousClone.Layers.Count; i++)
                        {
                            int cur = CloneMap.Layers.IndexOf(CloneMap.Layers[previousClone.Layers[i].Alias]);
                            if (cur > -1 && cur != i)
                                CloneMap.Layers.Move(cur, i);
                        }
                    }
                    index = 0;

                    // Both dictionaries key on the alias, which is also the list text.
                    // Dictionary.Add throws if that alias is already a key, and by then the layer
                    // is already in the live map.
                    LookupTable.Add(NewlayerOnClone.Alias, NewlayerOnClone.Alias);
                    RecentAddedLayers_LookupTable.Add(NewlayerOnClone.Alias, NewlayerOnClone.Alias);

                    lstbxLayerList.Items.Add(NewlayerOnClone.Alias);
                    index = lstbxLayerList.Items.IndexOf(NewlayerOnClone.Alias);
                    // Selecting the new item raises SelectedIndexChanged.
                    lstbxLayerList.SelectedIndex = index;
                }
                else
                {
                    MessageBox.Show("Please select .TAB file only");
                    // A file without the .TAB ending reopens the dialog recursively until a .TAB
                    // file is chosen or the dialog is cancelled.
                    OpenTabFile();
                }
            }
        }
        /// <summary>
        /// Queues the selected layer for removal after a protection check and a confirmation. The
        /// live map and the clone are untouched here, and only OK removes the layer.
        /// </summary>
        private void btnRemoveDataLayers_Click(object sender, EventArgs e)
        {
            try
            {
                if (lstbxLayerList.SelectedItem != null)
                {
                    string value = "";
                    // A non-empty protected list on MapControl is used; otherwise the built-in
                    // comma list applies. Matching is exact and case-sensitive against the list
                    // text.
                    if (MapControl.DefaultRightClickLayerControlProtectedMapLayerList != null && MapControl.DefaultRightClickLayerControlProtectedMapLayerList.Count > 0)
                    {
                        value = MapControl.DefaultRightClickLayerControlProtectedMapLayerList.OfType<string>().ToList()
                       .Find(item => item == lstbxLayerList.SelectedItem.ToString());
                    }
                    else
                    {
                        string layersRemovalRestricted = "Tract Border: Streets,Tract Border: Railroad,Tract Border:,"
                            + "State,Tract 1990,Tract 2000,Tract 2004,Tract 2017,County,County 2004,County 2017,"
                            + "MSA,MSA 2004,MSA 2006,MSA 2007,MSA 2008,MSA 2009,MSA 2010,MSA 2017,Data Labels,Dot Density,Thematic Shading,Thematic Overlay,Pie Theme";

                        value = layersRemovalRestricted.Split(',').OfType<string>().ToList()
                      .Find(item => item == lstbxLayerList.SelectedItem.ToString());
                    }

                    // Find returns null when no entry matches, so only layers not on the protected
                    // list reach the confirmation.
                    if (value == string.Empty || value == null)
                    {
                        if (MessageBox.Show("Are you sure you want to delete the selected layer", "Warning", MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            // The alias is queued only if the display name is a LookupTable key;
                            // Cancel clears the queue.
                            foreach (KeyValuePair<string, string> item in LookupTable)
                            {
                                if (item.Key == lstbxLayerList.SelectedItem.ToString())
                                {
                                    RemoveLayers_LookupTable.Add(item.Key, item.Value);
                                }

                            }
                            lstbxLayerList.Items.Remove(lstbxLayerList.SelectedItem);
                        }
                    }
                    else
                    {
                        MessageBox.Show(lstbxLayerList.SelectedItem.ToString() + " is a core map layer and can't be removed.", "Warning");
                    }

                    // The live map still holds the removed layer at this point, so the clone keeps
                    // it too and is only taken here when none exists yet.
                    if (CloneMap == null)
                        CloneMap = (MapInfo.Mapping.Map)MapControl.Map.Map.Clone();

                    lstbxLayerList.Refresh();
                    lstbxLayerList_SelectedIndexChanged(sender, e);
                }
                else
                {
                    MessageBox.Show("Please select a layer first", "Warning");
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Applies all staged changes to the live map in a fixed order: reorder, remove queued
        /// layers, refresh stored indexes, enable added layers. Then it clears the queues and sets
        /// DialogResult to OK.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            // custCoord is created on demand because the removal step calls DeleteTempLayerFromDB
            // on it; this runs outside the try.
            if (ThemeManager.Instance.custCoord == null)
            {
                ThemeManager.Instance.custCoord = new CustomCoordinate(MapControl);
            }
            try
            {
                // Shows the progress bar and disables the four action buttons while the map is
                // changed.
                HideControls();
                #region Layer Sequence
                bool isCompleted;
                // Repeats passes until one makes no move. Example: live [A,B,C], clone [B,A,C];
                // the first pass moves A from 0 to 1, giving [B,A,C], and the second pass finds
                // every index equal and stops.
                do
                {
                    isCompleted = false;

                    for (int i = 0; i < MapControl.Map.Map.Layers.Count; i++)
                    {
                        int origIdx = MapControl.Map.Map.Layers.IndexOf(MapControl.Map.Map.Layers[i]);
                        // Live and clone layers are matched by alias, not by object, since the
                        // clone holds copies.
                        int newIdx = CloneMap.Layers.IndexOf(CloneMap.Layers[MapControl.Map.Map.Layers[i].Alias]);

                        if (origIdx != newIdx)
                        {
                            MapControl.Map.Map.Layers.Move(origIdx, newIdx);
                            isCompleted = true;
                        }
                    }
                } while (isCompleted);
                #endregion
                #region Removing Layer
                // Removals run after the reorder and before layerIndexOnMap is updated, so those
                // indexes are taken once the removed layers are gone from the map.
                if (RemoveLayers_LookupTable.Count > 0)
                {
                    // Values are aliases, the same keys the live map's layer collection is indexed
                    // by here.
                    foreach (string value in RemoveLayers_LookupTable.Values)
                    {
                        // Dropping the alias from the recent set keeps the enable step below from
                        // touching a layer added and removed in one session.
                        RecentAddedLayers_LookupTable.Remove(value);
                        ThemeManager.Instance.custCoord.DeleteTempLayerFromDB(value);

                        #region Labels
                        foreach (LabelLayer lay in MapControl.Map.Map.Layers.GetMapLayerEnumerator(new FilterByLayerType(LayerType.Label)))
                        {
                            if (lay != null && lay.Name == "Labels")
                            {
                                // The label source is looked up by the layer alias and is only
                                // hidden and removed when it exists and has default properties.
                                if (lay.Sources[value] != null && lay.Sources[value].DefaultLabelProperties != null)
                                {
                                    lay.Sources[value].DefaultLabelProperties.Visibility.Enabled = false;
                                    lay.Sources.Remove(lay.Sources[value]);
                                }
                            }
                        }
                        #endregion

                        MapControl.Map.Map.Layers.Remove(value);

                    }
                }
                #endregion

                // For each key, ThemeManager's stored index is set to the layer's position after
                // reorder and removal; keys whose lookup gives -1 keep their old value.
                Array.ForEach<string>(ThemeManager.Instance.layerIndexOnMap.Keys.ToArray(), key =>
                {

                    int layerNameIndex = MapControl.Map.Map.Layers.IndexOf(MapControl.Map.Map.Layers[key]);
                    if (layerNameIndex > -1)
                        ThemeManager.Instance.layerIndexOnMap[key] = layerNameIndex;
                });
                // Layers added in this session were inserted disabled; here they become visible.
                foreach (IMapLayer currentLayer in MapControl.Map.Map.Layers)
                {
                    if (RecentAddedLayers_LookupTable.Count > 0 && RecentAddedLayers_LookupTable.ContainsValue(currentLayer.Alias))
                    {
                        currentLayer.Enabled = true;
                    }
                }

                // The queues are cleared only after every step above has completed.
                DialogResult = DialogResult.OK;
                MapControl.HideProgressBar();
                RemoveLayers_LookupTable.Clear();
                RecentAddedLayers_LookupTable.Clear();
                ThemeManager.Instance.LayerControlPrefrencesOn = true;
                MapControl.RefreshLoadLegend();
                ShowControls();
            }
            catch (Exception ex)
            {
                // ShowControls sets DialogResult to OK, so it is reset to None afterwards, which
                // keeps the dialog open after the failure.
                ShowControls();
                DialogResult = DialogResult.None;
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Undoes Add by removing each recently added layer, and drops queued removals and the
        /// clone's layers. Label sources that Add inserted are not removed here.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                DialogResult = DialogResult.Cancel;
                // Each value is an alias that is also the list text and a LookupTable key, so one
                // value clears the layer from all three places.
                foreach (string value in RecentAddedLayers_LookupTable.Values)
                {

                    MapControl.Map.Map.Layers.Remove(value);
                    lstbxLayerList.Items.Remove(value);
                    LookupTable.Remove(value);

                }

                RemoveLayers_LookupTable.Clear();
                RecentAddedLayers_LookupTable.Clear();

                if (CloneMap != null)
                {
                    CloneMap.Clear();
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Sets Up, Down and Remove from the selection: an empty list disables all three, index 0
        /// disables Up and enables Down, the last index disables Down, and a middle index enables
        /// both. With nothing selected the index is -1, which fails the first two index tests and
        /// leaves both arrows disabled.
        /// </summary>
        private void lstbxLayerList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (lstbxLayerList.Items.Count == 0)
                {
                    btnUp.Enabled = false;
                    btnDown.Enabled = false;
                    btnRemoveDataLayers.Enabled = false;
                    return;
                }

                btnRemoveDataLayers.Enabled = true;

                if (lstbxLayerList.SelectedIndex == 0)
                {
                    btnUp.Enabled = false;
                    btnDown.Enabled = true;
                    return;
                }
                if (lstbxLayerList.SelectedIndex == lstbxLayerList.Items.Count - 1)
                {
                    btnUp.Enabled = true;
                    btnDown.Enabled = false;
                    return;
                }
                // Reached only when nothing is selected, since index 0 of a one-item list is
                // handled above.
                if (lstbxLayerList.Items.Count == 1)
                {
                    btnUp.Enabled = false;
                    btnDown.Enabled = false;
                    return;
                }
                if (lstbxLayerList.SelectedIndex >= 1)
                {
                    btnUp.Enabled = true;
                    btnDown.Enabled = true;
                    return;
                }
                btnUp.Enabled = false;
                btnDown.Enabled = false;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Rebuilds the list and LookupTable from the live map in its current layer order, then
        /// takes the first clone. Fixed aliases get friendly names, some layers get a LookupTable
        /// entry but no list item, and the current LAR file layer gets neither.
        /// </summary>
        private void LayerControls_Load(object sender, EventArgs e)
        {
            try
            {
                lstbxLayerList.Items.Clear();
                LookupTable.Clear();
                foreach (IMapLayer layer in MapControl.Map.Map.Layers)
                {

                    // Layers matched in the default list are shown by Name, not Alias, and keyed
                    // by that Name.
                    if (IsLayerinDefaultList(layer.Alias))
                    {
                        lstbxLayerList.Items.Add(layer.Name);
                        LookupTable.Add(layer.Name, layer.Alias);
                    }
                    else if (layer.Alias == "linkLblSelectALayerAddDataLabel1")
                    {
                        // Data Labels is listed only when its label layer has sources, but its
                        // LookupTable entry is always added.
                        if (((layer as LabelLayer).Sources).Count > 0)
                        {
                            lstbxLayerList.Items.Add("Data Labels");
                        }
                        LookupTable.Add("Data Labels", layer.Alias);
                    }
                    else if (layer.Alias == "LANVARIOTempDotDensityLayer")
                    {
                        lstbxLayerList.Items.Add("Dot Density");
                        LookupTable.Add("Dot Density", layer.Alias);
                    }
                    else if (layer.Alias == "LANVARIOTempThematicOverlayLayer")
                    {
                        lstbxLayerList.Items.Add("Thematic Overlay");
                        LookupTable.Add("Thematic Overlay", layer.Alias);
                    }
                    else if (layer.Alias == "PieTheme")
                    {
                        lstbxLayerList.Items.Add("Pie Theme");
                        LookupTable.Add("Pie Theme", layer.Alias);
                    }
                    else if (layer.Alias == "LANVARIOThemeLayer")
                    {
                        lstbxLayerList.Items.Add("Thematic Shading");
                        LookupTable.Add("Thematic Shading", layer.Alias);
                    }
                    else if (layer.Alias == "DataLabelInfoTips")
                    {
                        // This and the named layers below get lookup entries without list items,
                        // so they cannot be selected.
                        LookupTable.Add("DataLabelInfoTips", layer.Alias);
                    }
                    else if (layer.Alias == "cbank2")
                    {
                        lstbxLayerList.Items.Add("Thematic Shading_2");
                        LookupTable.Add("Thematic Shading_2", layer.Alias);
                    }
                    else if (layer.Alias == "User Defined Features")
                    {
                        // Listed only when it is a feature layer and a search for all rows of its
                        // table finds at least one row; the lookup entry is added either way.
                        if (MapControl.Map.Map.Layers["User Defined Features"] as FeatureLayer != null)
                        {
                            MapInfo.Data.Table featTable = MapInfo.Engine.Session.Current.Catalog.GetTable("User Defined Features");
                            MapInfo.Data.SearchInfo srchInfo = MapInfo.Data.SearchInfoFactory.SearchAll();
                            srchInfo.QueryDefinition.SetColumns(new string[] { "*" });

                            if (MapInfo.Engine.Session.Current.Catalog.Search(featTable.Alias, srchInfo).Count > 0)
                            {
                                lstbxLayerList.Items.Add("User Defined Features");
                            }
                        }
                        LookupTable.Add("User Defined Features", layer.Alias);
                    }
                    else if (layer.Name == "LANVARIODataLabelLayer")
                    {
                        LookupTable.Add("LANVARIODataLabelLayer", layer.Alias);
                    }
                    else if (layer.Name == "LANVARIOTempPlotAnAddress")
                    {
                        LookupTable.Add("LANVARIOTempPlotAnAddress", layer.Alias);
                    }
                    else if (layer.Name == "Selected_Area")
                    {
                        LookupTable.Add("Selected_Area", layer.Alias);
                    }
                    else if (layer.Name == "Labels")
                    {
                        LookupTable.Add("Labels", layer.Alias);
                    }
                    else if (layer.Alias == LANVARIO.Map.MapControl.GetCurrentLARFileName())
                    {
                    }
                    else if (layer.Alias.Length > 16)
                    {
                        if (layer.Alias.Substring(0, 15) == "CustCoordLayer_")
                        {
                            lstbxLayerList.Items.Add(layer.Name.Trim());
                            LookupTable.Add(layer.Name, layer.Alias);
                        }
                        else
                        {
                            lstbxLayerList.Items.Add(layer.Alias);
                            LookupTable.Add(layer.Alias, layer.Alias);
                        }
                    }
                    else
                    {
                        lstbxLayerList.Items.Add(layer.Alias);
                        LookupTable.Add(layer.Alias, layer.Alias);
                    }
                }

                // Taken after the loop, so clone order starts equal to live order and list order
                // follows it for listed layers.
                CloneMap = (MapInfo.Mapping.Map)MapControl.Map.Map.Clone();
                lstbxLayerList_SelectedIndexChanged(sender, e);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        #endregion

        #region Custom Methods
        /// <summary>
        /// Swaps the items at the two indexes and selects newIndex, which raises
        /// SelectedIndexChanged and updates the arrow buttons.
        /// </summary>
        private void MoveItems(ListBox list, int oldIndex, int newIndex)
        {
            try
            {
                object tmp = list.Items[newIndex];
                list.Items[newIndex] = list.Items[oldIndex];
                list.Items[oldIndex] = tmp;
                list.SelectedIndex = newIndex;
                list.Refresh();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Moves the selected item one place up in the list and its layer to the clone position of
        /// the item it passed. Hidden layers between two listed ones keep their place relative to
        /// each other.
        /// </summary>
        private void btnUp_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                if (lstbxLayerList.SelectedItem != null)
                {
                    int index = this.lstbxLayerList.SelectedIndex;
                    int newIndex = (index > 0) ? index - 1 : 0;
                    MoveItems(this.lstbxLayerList, index, newIndex);
                    int layerIndex = CloneMap.Layers.IndexOf(CloneMap.Layers[LookupTable[lstbxLayerList.SelectedItem.ToString()]]);
                    if (layerIndex > -1)
                    {
                        // After the swap, the item at newIndex + 1 is the one that was above.
                        // Example: list [A,B,C] with B selected becomes [B,A,C]; B's clone layer
                        // is moved to A's clone index, pushing A down.
                        int newLayerIndex = CloneMap.Layers.IndexOf(CloneMap.Layers[LookupTable[lstbxLayerList.Items[newIndex + 1].ToString()]]);
                        CloneMap.Layers.Move(layerIndex, newLayerIndex);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

        }
        /// <summary>
        /// Moves the selected item one place down in the list and its layer to the clone position
        /// of the item it passed.
        /// </summary>
        private void btnDown_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                if (lstbxLayerList.SelectedItem != null)
                {
                    int index = this.lstbxLayerList.SelectedIndex;
                    int newIndex = (index < this.lstbxLayerList.Items.Count) ? index + 1 : lstbxLayerList.Items.Count - 1;
                    MoveItems(this.lstbxLayerList, index, newIndex);
                    int idx = CloneMap.Layers.IndexOf(CloneMap.Layers[LookupTable[lstbxLayerList.SelectedItem.ToString()]]);
                    if (idx > -1)
                    {
                        // After the swap, the item at newIndex - 1 is the one that was below.
                        // Example: list [A,B,C] with B selected becomes [A,C,B]; B's clone layer
                        // is moved to C's clone index.
                        int newIdx = CloneMap.Layers.IndexOf(CloneMap.Layers[LookupTable[lstbxLayerList.Items[newIndex - 1].ToString()]]);
                        CloneMap.Layers.Move(idx, newIdx);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

        }
        /// <summary>
        /// Returns true when the first layer in MapState.DefaultMapLayer1 whose alias matches
        /// case-insensitively is not one of the excluded layers. The loop stops at that first
        /// match, so later entries with the same alias are never checked.
        /// </summary>
        private bool IsLayerinDefaultList(string layerAlias)
        {
            bool isLayerinList = false;

            foreach (IMapLayer layer in LANVARIO.Map.Entities.MapState.DefaultMapLayer1)
            {
                if (layer.Alias.ToLower() == layerAlias.ToLower())
                {
                    // This alias check is case-sensitive, unlike the name checks below.
                    if (layer.Alias == "User Defined Features")
                    {
                        break;
                    }
                    if (layer.Name.ToLower() == "LANVARIODataLabelLayer".ToLower())
                    {
                        break;
                    }
                    if (layer.Name.ToLower() == "LANVARIOTempPlotAnAddress".ToLower())
                    {
                        break;
                    }
                    if (layer.Name.ToLower() == "Selected_Area".ToLower())
                    {
                        break;
                    }
                    if (layer.Name.ToLower() == "Labels".ToLower())
                    {
                        break;
                    }
                    isLayerinList = true;
                    break;
                }
            }
            return isLayerinList;
        }

        #region Progress bar
        /// <summary>
        /// Called by OK before any map change; starts the progress bar at 5 and disables the action
        /// buttons.
        /// </summary>
        private void HideControls()
        {
            MapControl.ShowProgressBar();
            MapControl.SetProgressBarValue(5);
            this.btnOk.Enabled = false;
            this.btnCancel.Enabled = false;
            this.btnAddDataLayers.Enabled = false;
            this.btnRemoveDataLayers.Enabled = false;
        }

        /// <summary>
        /// Re-enables the buttons and hides the progress bar; it also sets DialogResult to OK,
        /// which OK's catch overrides.
        /// </summary>
        private void ShowControls()
        {
            DialogResult = DialogResult.OK;
            MapControl.HideProgressBar();
            this.btnOk.Enabled = true;
            this.btnCancel.Enabled = true;
            this.btnAddDataLayers.Enabled = true;
            this.btnRemoveDataLayers.Enabled = true;
        }
        #endregion

        #endregion

        #region Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Designer components are disposed only on an explicit Dispose, not from a finalizer.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lstbxLayerList = new System.Windows.Forms.ListBox();
            this.lblLayers = new System.Windows.Forms.Label();
            this.btnUp = new System.Windows.Forms.Button();
            this.btnDown = new System.Windows.Forms.Button();
            this.btnAddDataLayers = new System.Windows.Forms.Button();
            this.btnRemoveDataLayers = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lstbxLayerList
            // 
            this.lstbxLayerList.FormattingEnabled = true;
            this.lstbxLayerList.Location = new System.Drawing.Point(15, 34);
            this.lstbxLayerList.Name = "lstbxLayerList";
            this.lstbxLayerList.ScrollAlwaysVisible = true;
            this.lstbxLayerList.Size = new System.Drawing.Size(476, 225);
            this.lstbxLayerList.TabIndex = 0;
            this.lstbxLayerList.SelectedIndexChanged += new System.EventHandler(this.lstbxLayerList_SelectedIndexChanged);
            // 
            // lblLayers
            // 
            this.lblLayers.AutoSize = true;
            this.lblLayers.Location = new System.Drawing.Point(12, 9);
            this.lblLayers.Name = "lblLayers";
            this.lblLayers.Size = new System.Drawing.Size(41, 13);
            this.lblLayers.TabIndex = 1;
            this.lblLayers.Text = "Layers:";
            // 
            // btnUp
            // 
            this.btnUp.Location = new System.Drawing.Point(497, 46);
            this.btnUp.Name = "btnUp";
            this.btnUp.Size = new System.Drawing.Size(75, 23);
            this.btnUp.TabIndex = 2;
            this.btnUp.Text = "Up";
            this.btnUp.UseVisualStyleBackColor = true;
            this.btnUp.MouseUp += new System.Windows.Forms.MouseEventHandler(this.btnUp_MouseUp);
            // 
            // btnDown
            // 
            this.btnDown.Location = new System.Drawing.Point(497, 75);
            this.btnDown.Name = "btnDown";
            this.btnDown.Size = new System.Drawing.Size(75, 23);
            this.btnDown.TabIndex = 3;
            this.btnDown.Text = "Down";
            this.btnDown.UseVisualStyleBackColor = true;
            this.btnDown.MouseUp += new System.Windows.Forms.MouseEventHandler(this.btnDown_MouseUp);
            // 
            // btnAddDataLayers
            // 
            this.btnAddDataLayers.Location = new System.Drawing.Point(15, 277);
            this.btnAddDataLayers.Name = "btnAddDataLayers";
            this.btnAddDataLayers.Size = new System.Drawing.Size(166, 26);
            this.btnAddDataLayers.TabIndex = 4;
            this.btnAddDataLayers.Text = "Add Data Layers";
            this.btnAddDataLayers.UseVisualStyleBackColor = true;
            this.btnAddDataLayers.Click += new System.EventHandler(this.btnAddDataLayers_Click);
            // 
            // btnRemoveDataLayers
            // 
            this.btnRemoveDataLayers.Location = new System.Drawing.Point(15, 309);
            this.btnRemoveDataLayers.Name = "btnRemoveDataLayers";
            this.btnRemoveDataLayers.Size = new System.Drawing.Size(166, 26);
            this.btnRemoveDataLayers.TabIndex = 5;
            this.btnRemoveDataLayers.Text = "Remove Data Layers";
            this.btnRemoveDataLayers.UseVisualStyleBackColor = true;
            this.btnRemoveDataLayers.Click += new System.EventHandler(this.btnRemoveDataLayers_Click);
            // 
            // btnOk
            // 
            this.btnOk.Location = new System.Drawing.Point(215, 350);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 6;
            this.btnOk.Text = "OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(296, 350);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 7;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // LayerControls
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(580, 382);
            this.ControlBox = false;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnRemoveDataLayers);
            this.Controls.Add(this.btnAddDataLayers);
            this.Controls.Add(this.btnDown);
            this.Controls.Add(this.btnUp);
            this.Controls.Add(this.lblLayers);
            this.Controls.Add(this.lstbxLayerList);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LayerControls";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Layer Control";
            this.Load += new System.EventHandler(this.LayerControls_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region Component Declaration Here

        /// <summary>
        /// Shows display names; LookupTable turns each one back into a layer alias.
        /// </summary>
        private ListBox lstbxLayerList;

        private Label lblLayers;

        private Button btnUp;

        private Button btnDown;

        private Button btnAddDataLayers;

        private Button btnRemoveDataLayers;

        private Button btnOk;

        private Button btnCancel;

        #endregion
    }
}

/*
 * Implements a Windows Forms dialog for choosing which custom-coordinate branch files to show on
 * the shared map. The constructor loads the default branch-location style into ThemeManager if no
 * style is set yet. The Load event then builds a tree with an "Add New File" node and an "Add
 * Existing Files" node, whose children are the database files that already have a matching map
 * layer. The Load event also re-ticks the files held in the static SelectedbranchFileList. When
 * Done is clicked, the form syncs that dictionary with the ticks, enables those layers with a font
 * point style override, joins the file names with commas in CurrentbranchFileName, and refreshes
 * the legend.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Xml;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using LANVARIO.Map.Features.Custom_Coordinates;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using MapInfo.Styles;
using MapInfo.Mapping;
using System.Reflection;

#endregion

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Custom Coordinates related methods
    /// </summary>    
    public partial class Custom_coordinate_Branch : Form
    {
        /// <summary>
        /// Comma-separated list of the selected file names, built in btn_Done_Click, for the caller
        /// to read after the dialog returns OK.
        /// </summary>
        public string CurrentbranchFileName { get; set; }
        /// <summary>
        /// Layer that ShowBranchLocationLayer styled most recently.
        /// </summary>
        private FeatureLayer _editedFeatureLayer = null;
        /// <summary>
        /// Map configuration XML, taken from the database or else from mapconfig.xml.
        /// </summary>
        private XmlDocument _defaultDoc = null;
        /// <summary>
        /// Static, so the selection outlives one dialog and is shared by every instance. Keys are
        /// the raw file names held in the child nodes' Tag, and this form only ever stores the
        /// BranchLocation value.
        /// </summary>
        public static Dictionary<string, LayerVisiblePrefrence> SelectedbranchFileList = new Dictionary<string, LayerVisiblePrefrence>();
        /// <summary>
        /// Used to strip earlier override styles from a layer before a new one is appended.
        /// </summary>
        private LayerManager _layerManager = null;
        /// <summary>
        /// Root node whose children are the selectable files. It is rebuilt on every
        /// PopulateCoordinateFile call.
        /// </summary>
        private TriStateTreeNode _existingTriStateTreeNode = null;
        /// <summary>
        /// Root node that opens the add-file dialog when clicked.
        /// </summary>
        private TriStateTreeNode _addFileTriStateTreeNode = null;
        private List<TriStateTreeNode> _listMapLayerModifiedTreeNode = new List<TriStateTreeNode>();
        /// <summary>
        /// Top-level nodes in display order: the add-file node first, then the existing-files node.
        /// </summary>
        private List<TriStateTreeNode> _listMapLayerTreeNode = null;
        /// <summary>
        /// Rows of custom coordinate files from the database. Column 0 holds the file name.
        /// </summary>
        private DataTable _dtCoordinateFileList = null;
        bool isCalled = true;

        public Custom_coordinate_Branch()
        {
            InitializeComponent();
            this.ShowIcon = false;
            // Needs ThemeManager's map control to exist already, because its map is read at
            // construction.
            _layerManager = new LayerManager(ThemeManager.Instance.MapControl.Map.Map);
            // Runs before the Load event, so the branch style settings are ready before any layer
            // is styled.
            LoadDefaltSetting();
            
            // Turns selection into check toggling: clicking any node flips its Checked state, and
            // the selection change itself is cancelled.
            Branchlist.BeforeSelect += (sender, e) =>
            {
                e.Node.Checked = !e.Node.Checked;
                e.Cancel = true;
            };

            // Routes clicks on the two root nodes by their Tag. Child nodes carry file names as
            // tags, so they match neither branch.
            Branchlist.NodeMouseClick += (senderApply, appEvent) =>
            {
                if (appEvent.Node is TriStateTreeNode)
                {
                    TriStateTreeNode rootNode = appEvent.Node as TriStateTreeNode;
                    if (rootNode.Tag != null)
                    {
                        string RootNodetext = rootNode.Tag.ToString();

                        if (RootNodetext == "AddExistingFiles")
                        {
                            // Clicks at X 20 or less on the existing-files row are ignored. Only
                            // clicks further right open the coordinate dialog.
                            if (appEvent.Location.X > 20)
                            {
                                using (MapControlCustomCoordinate objCustomCoordinate = new MapControlCustomCoordinate(1))
                                {
                                    if (DialogResult.OK == objCustomCoordinate.ShowDialog())
                                    {
                                        // Rebuilds the tree so files added in the dialog appear.
                                        // This drops any ticks not yet saved with Done.
                                        PopulateCoordinateFile();
                                    }
                                }
                            }
                        }

                        if (RootNodetext == "AddFile")
                        {
                            using (AddCustomCoordinateFile frmAddCustomCoordinate = new AddCustomCoordinateFile(CoordinateFileType.Branch,ThemeManager.Instance.MapControl,false))
                            {
                                if (frmAddCustomCoordinate.ShowDialog() == DialogResult.OK)
                                {
                                    try
                                    {
                                      
                                        // Refreshes the tree after a file is added. The finally
                                        // block closes this form whether or not the refresh
                                        // throws, so the new file is not selected here.
                                        PopulateCoordinateFile();
                                        
                                        
                                    }
                                    catch (Exception ex)
                                    {
                                        ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                                    }
                                    finally
                                    {
                                        Close();
                                    }
                                }
                            }
                        }
                    }
                }
            };
        }
        /// <summary>
        /// Done Button Click Event
        /// </summary>        
        private void btn_Done_Click(object sender, EventArgs e)
        {
            try
            {
                // Syncs the dictionary with the ticks first, then enables every entry. The order
                // matters because unticked files are disabled and removed before the enable pass.
                if (Branchlist != null)
                {
                    AddSelectedLayers(Branchlist);
                    ShowHideSelectedLayers();
                }

                // ShowHideLayer resets CurrentbranchFileName to empty whenever it enables a layer,
                // so this normally builds a fresh list. For example, keys "A" and "B" give "A,B,"
                // and then "A,B" once the trailing comma is removed.
                foreach (KeyValuePair<string, LayerVisiblePrefrence> SelectedbranchFile in SelectedbranchFileList)
                {
                    CurrentbranchFileName = CurrentbranchFileName + SelectedbranchFile.Key + ",";
                }


                if (!string.IsNullOrEmpty(CurrentbranchFileName) && CurrentbranchFileName.EndsWith(","))
                {
                    StringBuilder sb = new StringBuilder();
                    sb.Append(CurrentbranchFileName);
                    sb.Remove(sb.Length - 1, 1);
                    CurrentbranchFileName = sb.ToString();
                }
                // Lets pending window messages, such as layer redraws, run before the legend
                // refresh.
                Application.DoEvents();

                ThemeManager.Instance.MapControl.RefreshLoadLegend();


                // Setting OK and then closing in finally closes the dialog even when an earlier
                // step throws. In that case DialogResult is never set to OK.
                DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                Close();
            }
        }
        /// <summary>
        /// Only children of the "AddExistingFiles" root are read. A ticked child is stored as
        /// BranchLocation, and removing the key first overwrites any earlier value. An unticked
        /// child that is stored is disabled on the map and removed. An exception stops the pass and
        /// skips the remaining nodes.
        /// </summary>
        private void AddSelectedLayers(TriStateTreeView tree)
        {
            try
            {
                // Reads Tag on every root node, so each root must have a Tag.
                // PopulateCoordinateFile gives one to both roots.
                Array.ForEach(tree.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                            childNode => { if (childNode.Tag.ToString() == "AddExistingFiles")
                                            {

                                                Array.ForEach(childNode.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                            childChildNode =>
                                            {
                                                if (childChildNode.Checked)
                                                {
                                                    if (SelectedbranchFileList.ContainsKey(childChildNode.Tag.ToString()))
                                                    {
                                                        SelectedbranchFileList.Remove(childChildNode.Tag.ToString());
                                                        SelectedbranchFileList.Add(childChildNode.Tag.ToString(), LayerVisiblePrefrence.BranchLocation);
                                                    }
                                                    else
                                                    {
                                                        SelectedbranchFileList.Add(childChildNode.Tag.ToString(), LayerVisiblePrefrence.BranchLocation);
                                                    }

                                                }
                                                else
                                                {
                                                    // Removing from the dictionary inside its own
                                                    // foreach is only safe because the loop breaks right
                                                    // after the Remove. The next enumeration step would
                                                    // otherwise fail.
                                                    foreach (KeyValuePair<string, LayerVisiblePrefrence> SelectedbranchFile in SelectedbranchFileList)
                                                    {
                                                        if (SelectedbranchFile.Key == childChildNode.Tag.ToString() && SelectedbranchFile.Value == LayerVisiblePrefrence.BranchLocation)
                                                        {
                                                            childChildNode.Checked = false;
                                                            ShowHideLayer(SelectedbranchFile.Key, false, LayerVisiblePrefrence.BranchLocation);
                                                            SelectedbranchFileList.Remove(childChildNode.Tag.ToString());
                                                            break;
                                                        }
                                                    }

                                                }
                                            }
                                            );
                                            }
                                            }
                                            );
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Rebuilds the tree and then re-ticks every file already in SelectedbranchFileList, so
        /// earlier choices show up when the dialog reopens.
        /// </summary>
        private void Custom_coordinate_Branch_Load(object sender, EventArgs e)
        {

            PopulateCoordinateFile();
            this.Branchlist.Refresh();
            this.Branchlist.Invalidate();

            try
            {
                Array.ForEach(Branchlist.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                           childNode =>
                                           {
                                               if (childNode.Tag.ToString() == "AddExistingFiles")
                                               {
                                                   Array.ForEach(childNode.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                                                                        childChildNode =>
                                                                                        {
                                                                                            // Setting Checked directly does not pass through the
                                                                                            // BeforeSelect toggle, so a restored tick is not
                                                                                            // flipped back.
                                                                                            foreach (KeyValuePair<string, LayerVisiblePrefrence> SelectedbranchFile in SelectedbranchFileList)
                                                                                            {
                                                                                                if (SelectedbranchFile.Key == childChildNode.Tag.ToString() && SelectedbranchFile.Value == LayerVisiblePrefrence.BranchLocation)
                                                                                                {
                                                                                                    childChildNode.Checked = true;
                                                                                                }
                                                                                            }
                                                                                        }
                                                   );
                                               }
                                           }
                                           );
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

        }

        /// <summary>
        /// Populate Coordinate File Collection
        /// </summary>       
        public void PopulateCoordinateFile()
        {
            string strCustomCoordinatesFileName = null;
            // Clears the tree and rebuilds both roots from scratch on each call. Tick states are
            // lost and must be restored by the caller, as the Load handler does.
            Branchlist.Nodes.Clear();
            // The tree-wide check boxes are turned off. Visibility is then controlled per node
            // through CheckboxVisible, so only file nodes show a box.
            Branchlist.CheckBoxes = false;
            _listMapLayerTreeNode = new List<TriStateTreeNode>();
            TriStateTreeNode layernode = null;

            _addFileTriStateTreeNode = new TriStateTreeNode("Add File");
            _addFileTriStateTreeNode.Tag = "AddFile";
            _addFileTriStateTreeNode.ForeColor = Color.Blue;
            _addFileTriStateTreeNode.NodeFont = new System.Drawing.Font(new System.Drawing.Font("Arial", 8), FontStyle.Underline);
            _addFileTriStateTreeNode.ToolTipText = "Add New File";
            _addFileTriStateTreeNode.Text = "Add New File";
            // Index 7 is the image the designer also sets as the tree's default node image.
            _addFileTriStateTreeNode.ImageIndex = 7;
            _addFileTriStateTreeNode.SelectedImageIndex = 7;
            _addFileTriStateTreeNode.CheckboxVisible = false;
            _addFileTriStateTreeNode.IsContainer = false;
            _listMapLayerTreeNode.Add(_addFileTriStateTreeNode);

            _existingTriStateTreeNode = new TriStateTreeNode("Existing Files", 0, 1);
            _existingTriStateTreeNode.Tag = "AddExistingFiles";
            _existingTriStateTreeNode.ForeColor = Color.Blue;
            _existingTriStateTreeNode.NodeFont = new System.Drawing.Font(new System.Drawing.Font("Arial", 8), FontStyle.Underline);
            _existingTriStateTreeNode.ToolTipText = "Add Existing Files";
            _existingTriStateTreeNode.Text = "Add Existing Files";
            _existingTriStateTreeNode.ImageIndex = 7;
            _existingTriStateTreeNode.SelectedImageIndex = 7;
            _existingTriStateTreeNode.IsContainer = false;
            _existingTriStateTreeNode.CheckboxVisible = false;

            // Returns null when there are no rows to show. In that case the existing-files root is
            // added without children.
            _dtCoordinateFileList = SQLDBManager.Instance.GetAllCoustomCoordinateFileFromDB(null, 1);
            if (_dtCoordinateFileList != null)
            {
                _dtCoordinateFileList.DefaultView.Sort = _dtCoordinateFileList.Columns[0].ColumnName;

                for (int i = 0; i < _dtCoordinateFileList.Rows.Count; i++)
                {
                    // The layer name is derived as "CustCoordLayer_" plus the file name with
                    // trailing whitespace trimmed and passed through RemoveSpecialCharacters.
                    // ShowHideLayer derives it the same way, so both must stay in step.
                    string strFileName = AddCustomCoordinateFile.RemoveSpecialCharacters(_dtCoordinateFileList.Rows[i][0].ToString().TrimEnd());
                    string slayer = "CustCoordLayer_" + strFileName;
                    // Files without a loaded feature layer of that name are skipped and cannot be
                    // chosen.
                    if (ThemeManager.Instance.MapControl.Map.Map.Layers[slayer] is FeatureLayer)
                    {
                        strCustomCoordinatesFileName = _dtCoordinateFileList.Rows[i][0].ToString();
                        layernode = new TriStateTreeNode(strCustomCoordinatesFileName);
                        // The Tag keeps the untrimmed database name, which is used as the
                        // dictionary key.
                        layernode.Tag = strCustomCoordinatesFileName;
                        layernode.CheckboxVisible = true;
                        layernode.ToolTipText = strCustomCoordinatesFileName;
                        layernode.Text = strCustomCoordinatesFileName;
                        _existingTriStateTreeNode.Nodes.Add(layernode);
                    }
                }
            }
            _listMapLayerTreeNode.Add(_existingTriStateTreeNode);
            
            // Makes sure neither root node shows a check box.
            foreach (TriStateTreeNode MapTreeNode in _listMapLayerTreeNode)
            {
                MapTreeNode.CheckboxVisible = false;
            }
            this.Branchlist.Nodes.AddRange(_listMapLayerTreeNode.ToArray());
            this.Branchlist.Refresh();
            Branchlist.Invalidate();
            // Expands the tree so file nodes are visible without clicking the root.
            Branchlist.ExpandAll();
        }
        /// <summary>
        /// Show & Hide Layer
        /// </summary>       
        public void ShowHideSelectedLayers()
        {
            try
            {
                foreach (KeyValuePair<string, LayerVisiblePrefrence> sSelectLayer in SelectedbranchFileList)
                {
                    ShowHideLayer(sSelectLayer.Key, true, sSelectLayer.Value);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Show Hide Layer 
        /// </summary>        
        private void ShowHideLayer(string slayer, bool isShow, LayerVisiblePrefrence LayerType)
        {
            // Logs the declaring type and method signature as a trace entry.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                string strSelectedLayer = AddCustomCoordinateFile.RemoveSpecialCharacters(slayer.TrimEnd());
                string coordinateFileLayerName = "CustCoordLayer_" + strSelectedLayer;
                if (ThemeManager.Instance.MapControl.Map.Map != null)
                {
                    IMapLayer layer = ThemeManager.Instance.MapControl.Map.Map.Layers[coordinateFileLayerName];
                    if (layer != null)
                    {
                        if (layer is FeatureLayer)
                        {
                            ((FeatureLayer)ThemeManager.Instance.MapControl.Map.Map.Layers[coordinateFileLayerName]).Enabled = isShow;
                            // Clears the accumulated name list. btn_Done_Click depends on this
                            // reset to rebuild the list from the dictionary alone.
                            CurrentbranchFileName = string.Empty;

                            if (LayerType == LayerVisiblePrefrence.BranchLocation)
                                ShowBranchLocationLayer(coordinateFileLayerName);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Show & hide Branch Location Layer
        /// </summary>        
        private void ShowBranchLocationLayer(string BranchFileName)
        {
            _editedFeatureLayer = ThemeManager.Instance.MapControl.Map.Map.Layers[BranchFileName] as FeatureLayer;
            if (_editedFeatureLayer != null)
            {
                // Removing earlier overrides first keeps repeated calls from stacking modifiers on
                // the layer.
                _layerManager.RemoveLayerOverrideStyles(_editedFeatureLayer);
                FontPointStyle objFontStyle = null;
                Color color1 = default(Color);
                string[] rgb = ThemeManager.Instance.DefaultBranchLocationMapSettings.FontForeColor.Split(',');
                // FontForeColor is parsed as red, green, blue. For example, "255,0,0" gives pure
                // red with full alpha. Missing or non-numeric parts throw, and the calling
                // ShowHideLayer catches the exception.
                color1 = Color.FromArgb(Convert.ToInt32(rgb[0]), Convert.ToInt32(rgb[1]), Convert.ToInt32(rgb[2]));
                // The font size comes from the map control's bank style, while the point style
                // below takes its size from the settings' FontSize string.
                MapInfo.Styles.Font font = new MapInfo.Styles.Font(ThemeManager.Instance.DefaultBranchLocationMapSettings.FontName, Convert.ToDouble(ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontSize), color1, color1, FontFaceStyle.Regular, FontWeight.ExtraBold, TextEffect.Normal, TextDecoration.None, TextCase.Unspecified, false, false);
                // FontCode is converted to a 16-bit symbol code, so it must be a numeric string in
                // Int16 range.
                objFontStyle = new FontPointStyle(Convert.ToInt16(ThemeManager.Instance.DefaultBranchLocationMapSettings.FontCode), font, 0, color1, double.Parse(ThemeManager.Instance.DefaultBranchLocationMapSettings.FontSize));
                FeatureOverrideStyleModifier fostyleModifier = new FeatureOverrideStyleModifier(null, new CompositeStyle(objFontStyle));
                _editedFeatureLayer.Modifiers.Append(fostyleModifier);
            }
        }

        #region Load Setting
        /// <summary>
        /// Load  Default Settings
        /// </summary>        
        private void LoadDefaltSetting()
        {
            XmlElement root = null;
            try
            {
               //	LOADING DIFFERENT SETTINGS FROM DATABASE

                _defaultDoc  = ThemeManager.Instance.MapControl.GetmapConfigSettingFromDB();
                if (_defaultDoc  == null)
                {
                    _defaultDoc  = new XmlDocument();
                    _defaultDoc.Load(Path.Combine(ThemeManager.Instance.MapControl.MapAppPath, "mapconfig.xml"));
                }

                root = _defaultDoc.DocumentElement;
                if (ThemeManager.Instance.DefaultBranchLocationMapSettings == null)
                {
                    LoadDefaultBranchLocationSetting(root);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Load Default Branch Location
        /// </summary>        
        private void LoadDefaultBranchLocationSetting(XmlElement root)
        {
            try
            {
                ThemeManager.Instance.DefaultBranchLocationMapSettings = new DefaultBranchLocationMapSetting();

                XmlNode nodeDefaultBranchLocationMapping = root.SelectSingleNode("//DefaultBranchLocationMappingBufferStyle");
                // If a child element is absent, SelectSingleNode returns null and reading
                // InnerText throws. The catch block below handles that.
                string LineWidth = nodeDefaultBranchLocationMapping.SelectSingleNode("LineWidth").InnerText;
                string LineColor = nodeDefaultBranchLocationMapping.SelectSingleNode("LineColor").InnerText;
                string LineStyle = nodeDefaultBranchLocationMapping.SelectSingleNode("LineStyle").InnerText;
                string FillColor = nodeDefaultBranchLocationMapping.SelectSingleNode("FillColor").InnerText;
                string FillStyle = nodeDefaultBranchLocationMapping.SelectSingleNode("FillStyle").InnerText;
                string Transparency = nodeDefaultBranchLocationMapping.SelectSingleNode("Transparency").InnerText;

                if (LineWidth != null && LineColor != null && LineStyle != null && FillStyle != null && Transparency != null)
                {
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.LineWidth = Convert.ToDouble(LineWidth);
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.LineColor = LineColor;
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.LineStyle = Convert.ToInt32(LineStyle);
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.FillColor = FillColor;
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.FillStyle = Convert.ToInt32(FillStyle);
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.Transparency = Convert.ToDouble(Transparency);
                }

                // Font values are copied only when all four are present and non-empty. Otherwise
                // the new settings object keeps its defaults.
                XmlNode nodeDefaultBranchLocationMappingBankStyle = root.SelectSingleNode("//DefaultBranchLocationMappingBankStyle");
                string FontName = nodeDefaultBranchLocationMappingBankStyle.SelectSingleNode("FontName").InnerText;
                string FontCode = nodeDefaultBranchLocationMappingBankStyle.SelectSingleNode("FontCode").InnerText;
                string FontSize = nodeDefaultBranchLocationMappingBankStyle.SelectSingleNode("FontSize").InnerText;
                string FontForeColor = nodeDefaultBranchLocationMappingBankStyle.SelectSingleNode("FontForeColor").InnerText;

                if (FontName != null && FontCode != null && FontSize != null && FontForeColor != null && FontName.Length != 0 && FontCode.Length != 0 && FontSize.Length != 0 && FontForeColor.Length != 0)
                {
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.FontName = FontName;
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.FontCode = FontCode;
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.FontSize = FontSize;
                    ThemeManager.Instance.DefaultBranchLocationMapSettings.FontForeColor = FontForeColor;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        #endregion

        #region Windows Forms Designer  generated code

        /// <summary>
        /// Disposes the components container created by InitializeComponent, which holds the image
        /// list.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The tree draws custom check images from imageList1: index 5 for unchecked, 6 for checked
        /// and 4 for indeterminate.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Custom_coordinate_Branch));
            this.btn_Done = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.Branchlist = new TriStateTreeView();
            this.SuspendLayout();
            // 
            // btn_Done
            // 
            this.btn_Done.Location = new System.Drawing.Point(326, 373);
            this.btn_Done.Name = "btn_Done";
            this.btn_Done.Size = new System.Drawing.Size(75, 23);
            this.btn_Done.TabIndex = 7;
            this.btn_Done.Text = "Done";
            this.btn_Done.UseVisualStyleBackColor = true;
            this.btn_Done.Click += new System.EventHandler(this.btn_Done_Click);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Fuchsia;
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
            // 
            // Branchlist
            // 
            this.Branchlist.CheckBoxes = true;
            this.Branchlist.CheckedImageIndex = 6;
            this.Branchlist.FullRowSelect = true;
            this.Branchlist.ImageIndex = 7;
            this.Branchlist.ImageList = this.imageList1;
            this.Branchlist.IndeterminateImageIndex = 4;
            this.Branchlist.Location = new System.Drawing.Point(1, 5);
            this.Branchlist.Name = "Branchlist";
            this.Branchlist.SelectedImageIndex = 7;
            this.Branchlist.Size = new System.Drawing.Size(319, 406);
            this.Branchlist.TabIndex = 8;
            this.Branchlist.UncheckedImageIndex = 5;
            this.Branchlist.UseCustomImages = true;
            // 
            // Custom_coordinate_Branch
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(404, 418);
            this.Controls.Add(this.Branchlist);
            this.Controls.Add(this.btn_Done);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Custom_coordinate_Branch";
            this.ShowIcon = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Custom Coordinates";
            this.Load += new System.EventHandler(this.Custom_coordinate_Branch_Load);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Container that owns imageList1, so the image list is released with the form.
        /// </summary>
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Button btn_Done;
        private System.Windows.Forms.ImageList imageList1;
        /// <summary>
        /// Tri-state tree holding the two root nodes and the file nodes beneath them.
        /// </summary>
        private TriStateTreeView Branchlist;


        #endregion

    }
}

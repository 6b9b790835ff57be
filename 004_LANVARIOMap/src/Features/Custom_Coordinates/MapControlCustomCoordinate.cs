/*
 * A dialog that lists the custom coordinate files stored in the database and adds each file the
 * user checks to the map as a styled point layer. On Load, PopulateCoordinateFile builds one
 * container root with a checkable child node per file, skipping files whose "CustCoordLayer_"
 * layer is already a FeatureLayer on the map. Each child keeps the file id in Name, the display
 * name in Text and the default style string in Tag. When Done is clicked, ApplySelectedLayers
 * walks the checked children and, for each one, calls CreateCustomCoordinateLayer and then
 * LoadLayerPreferenceStyle. Both of those methods identify the file through the node values.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Drawing;

using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Tools;
using MapInfo.Data;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Windows.Controls;
using MapInfo.Styles;

using LANVARIO.Map.Controls;
using LANVARIO.Map.Manager;
using LANVARIO.Map.Entities;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using System.IO;
using System.Xml.Serialization;
using Button = System.Windows.Forms.Button;
namespace LANVARIO.Map.Features.Custom_Coordinates
{
    /// <summary>
    /// MapControlCustomCoordinate class
    /// </summary>
    public class MapControlCustomCoordinate : Form
    {
        #region @ Members @

        /// <summary>
        /// File mode set by the constructor and passed to GetAllCoustomCoordinateFileFromDB, so it
        /// decides which files the tree lists.
        /// </summary>
        int _CoordinateFileMode = 0;

        /// <summary>
        /// Replaced by the query result each time PopulateCoordinateFile runs.
        /// </summary>
        DataTable _dtCoordinateFileList = null;

        BasePointStyle _defaultSymbolStyle = null;

        double _transparency = 0;

        private IContainer components = null;
        private Button btn_Done;
        private ImageList imageList1;
        private TriStateTreeView CustomCordinateTreeView;

        #endregion

        #region @ Constructors @

        /// <summary>
        /// Constructor
        /// </summary>
        public MapControlCustomCoordinate(int CoordinateFileMode)
        {
            InitializeComponent();

            // Stored after the controls are built; it is first read when the Load event fills the
            // tree.
            _CoordinateFileMode = CoordinateFileMode;
        }

        #endregion
       
        #region @ Events @

        /// <summary>
        /// btn_Done_Click event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btn_Done_Click(object sender, EventArgs e)
        {
            // Logs the declaring type and method signature on each click.
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
            try
            {
                // Errors raised while creating or styling layers are caught inside
                // ApplySelectedLayers, so the dialog still closes with OK.
                ApplySelectedLayers(this.CustomCordinateTreeView);
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Create Custom Coordinate Layer
        /// </summary>
        /// <param name="tree"></param>
        private void ApplySelectedLayers(TriStateTreeView tree)
        {
            try
            {
                // Only two levels are visited: the root containers and their direct children. Only
                // the children are files that can be checked.
                TriStateTreeNode[] rootNode = tree.Nodes.OfType<TriStateTreeNode>().ToArray();
                // The try block wraps the whole loop, so an exception on one file skips every file
                // after it.
                Array.ForEach(rootNode, childNode =>
                {
                    TriStateTreeNode[] rootNode2 = childNode.Nodes.OfType<TriStateTreeNode>().ToArray();
                    Array.ForEach(rootNode2, childChildNode =>
                    {
                        if (childChildNode.Checked)
                        {
                            // Name holds Custcordid, Text the file name and Tag the style string,
                            // all set in PopulateCoordinateFile.
                            CreateCustomCoordinateLayer(childChildNode.Name, childChildNode.Text, childChildNode.Tag.ToString());
                            // Runs after the layer is created because LoadLayerPreferenceStyle
                            // styles nothing when no layer with the prefixed name is on the map.
                            LoadLayerPreferenceStyle(ThemeManager.Instance.MapControl.Map.Map, childChildNode.Text, childChildNode.Tag.ToString());
                        }
                    });
                });
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Create Custom Coordinate Layer 
        /// </summary>
        /// <param name="CoordinateLayerID"></param>
        /// <param name="CoordinateLayerName"></param>
        /// <param name="CoordinateLayerStyle"></param>
        private void CreateCustomCoordinateLayer(string CoordinateLayerID, string CoordinateLayerName, string CoordinateLayerStyle )
        {
            DataTable dtCustCoordDetails = null; 
            try
            {
                // An empty id means there is nothing to query, so no layer is created.
                if (!String.IsNullOrEmpty(CoordinateLayerID))
                {
                    dtCustCoordDetails = SQLDBManager.Instance.GetCustCoordPoint(CoordinateLayerID.TrimEnd());
                    // No layer is built for a file with no point rows or no style string.
                    if (dtCustCoordDetails != null && dtCustCoordDetails.Rows.Count > 0 && !String.IsNullOrEmpty(CoordinateLayerStyle))
                    {
                        ThemeManager.Instance.CreateTempPointLayer(CoordinateLayerName, CoordinateLayerStyle, dtCustCoordDetails, false, false, false);
                    }                    
                }                
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                dtCustCoordDetails = null;
            }
        }

        /// <summary>
        /// Clicking a node row toggles its check state and cancels the selection, so nodes never
        /// stay selected. The row acts as one large check box.
        /// </summary>
        private void CustomCordinateTreeView_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
            e.Node.Checked = !e.Node.Checked;
            e.Cancel = true;
        }

        #endregion

        /// <summary>
        /// Custom Coordinate Form Load Event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MapControlCustomCoordinate_Load(object sender, EventArgs e)
        {
            this.PopulateCoordinateFile();
        }

        /// <summary>
        /// Create Coordinate File Tree
        /// </summary>
        public void PopulateCoordinateFile()
        {
            List<TriStateTreeNode> nodeList = new List<TriStateTreeNode>();
            // Clearing first means a repeated call rebuilds the tree instead of appending
            // duplicate nodes.
            this.CustomCordinateTreeView.Nodes.Clear();
            CustomCordinateTreeView.CheckBoxes = false;
            TriStateTreeNode tNode = null;
            // Reads every file for the current mode; the first argument is passed as null.
            _dtCoordinateFileList = SQLDBManager.Instance.GetAllCoustomCoordinateFileFromDB(null, _CoordinateFileMode);
            // Base Category
            TriStateTreeNode rootCategory1 = new TriStateTreeNode("Existing Files", 0, 1);
            rootCategory1.Tag = "Existing Files";                        
            rootCategory1.ToolTipText = "Existing Files";
            rootCategory1.Text = "Existing Files";
            rootCategory1.IsContainer = true;
            if (_dtCoordinateFileList != null)
            {
                for (int i = 0; i < _dtCoordinateFileList.Rows.Count; i++)
                {
                    // Each value is trimmed at the end so padded database columns match layer
                    // names and node keys.
                    string id = _dtCoordinateFileList.Rows[i]["Custcordid"].ToString().TrimEnd();
                    string name = _dtCoordinateFileList.Rows[i]["Name"].ToString().TrimEnd();
                    string style = _dtCoordinateFileList.Rows[i]["Style"].ToString().TrimEnd();
                    string custLayerName = AddCustomCoordinateFile.RemoveSpecialCharacters(name);
                    // The layer name is built exactly as in LoadLayerPreferenceStyle. For example,
                    // a cleaned name "Sites1" gives "CustCoordLayer_Sites1".
                    string layerName = "CustCoordLayer_" + custLayerName;
                    // The test is false when no layer has this name or when the layer is not a
                    // FeatureLayer. Only files already shown as feature layers are left out of the
                    // list.
                    bool cusLayer = ThemeManager.Instance.MapControl.Map.Map.Layers[layerName] is FeatureLayer;
                    if (!cusLayer)
                    {
                        tNode = new TriStateTreeNode(name);
                        tNode.Tag = style;
                        tNode.Name = id;
                        tNode.CheckboxVisible = true;
                        tNode.ToolTipText = name;
                        tNode.Text = name;
                        rootCategory1.Nodes.Add(tNode);
                    }
                }
            }
            this.CustomCordinateTreeView.BeforeSelect += new TreeViewCancelEventHandler(CustomCordinateTreeView_BeforeSelect);
            nodeList.Add(rootCategory1);
            // nodeList holds only the root container, so only the root hides its check box; file
            // nodes keep theirs.
            foreach (TriStateTreeNode node in nodeList)
            {
                node.CheckboxVisible = false;
            }
            this.CustomCordinateTreeView.Nodes.AddRange(nodeList.ToArray());
            // Sort orders the nodes alphabetically by text after they are added and expanded.
            this.CustomCordinateTreeView.Refresh(); this.CustomCordinateTreeView.Invalidate(); CustomCordinateTreeView.ExpandAll(); CustomCordinateTreeView.Sort();
        }

        /// <summary>
        /// Load Layer Preference Style on Map
        /// </summary>
        /// <param name="map"></param>        
        /// <param name="layerName"></param>
        /// <param name="layerstringstyle"></param>
        private void LoadLayerPreferenceStyle(MapInfo.Mapping.Map map, string layerName, string layerstringstyle)
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
            try
            {
                LayerManager mgrLayer = new LayerManager(map);
                // Rebuilds the map layer name the same way as PopulateCoordinateFile, so the
                // lookup below finds the layer that was just created.
                string custLayerName = AddCustomCoordinateFile.RemoveSpecialCharacters(layerName.TrimEnd());
                string layerNameTemp = "CustCoordLayer_" + custLayerName;
                string htmlLayerName = layerNameTemp;
                if (htmlLayerName.StartsWith("CustCoordLayer_"))
                {
                    htmlLayerName = htmlLayerName.Substring("CustCoordLayer_".Length);
                }
                // Settings are keyed by the current user id and the plain display name, not by the
                // prefixed layer name.
                DataTable dtUserSettings = SQLDBManager.Instance.GetUserSettings(ThemeManager.Instance.MapControl.CurrentUser.Id, layerName);
                FeatureStyleModifier customModifier = null;
              
                FeatureLayer customerLayer = map.Layers[layerNameTemp] as FeatureLayer;
                if (customerLayer != null)
                {
                    CompositeStyle compStyle = null;
                    // A saved user setting takes priority; the file's own style string is used
                    // only when the user has no saved row.
                    if (dtUserSettings != null && dtUserSettings.Rows.Count > 0)
                    {
                        // The first column of the first row holds the setting as serialized XML.
                        string settingData = dtUserSettings.Rows[0][0].ToString();
                        if (!string.IsNullOrEmpty(settingData))
                        {
                            // Every occurrence of this literal text is removed before the XML is
                            // parsed.
                            settingData = settingData.Replace("&#x1", "");
                            CustomCordSymbolSetting custObj = null;
                            //Create symbol from string
                            using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(settingData)))
                            {
                                XmlSerializer xmlSerial = new XmlSerializer(typeof(CustomCordSymbolSetting));
                                custObj = (CustomCordSymbolSetting)xmlSerial.Deserialize(stream);
                                stream.Flush();
                                stream.Close();
                            }
                            //Create font style                            
                            if (custObj != null && !string.IsNullOrEmpty(custObj.FontStyleString))
                            {
                                compStyle = ThemeManager.Instance.GetCustCordPointStyle(custObj.FontStyleString);
                                //Apply transparency, Transparency is between 0-100%(opaque to transparent)
                                if (compStyle != null)
                                {
                                    // A value outside 0 to 100 leaves the style's colour and alpha
                                    // unchanged.
                                    if (custObj.Transparency >= 0.00 && custObj.Transparency <= 100.00)
                                    {
                                        // Maps percent transparency to an alpha value, where 0
                                        // becomes 255 (opaque) and 100 becomes 0. For example, 25
                                        // gives 75 * 2.55 = 191.25, and the ceiling makes it 192.
                                        double transparency = (100 - custObj.Transparency) * 2.55;
                                        transparency = Math.Ceiling(transparency);
                                        compStyle.SymbolStyle.Color = Color.FromArgb(Convert.ToInt32(transparency), compStyle.SymbolStyle.Color);
                                    }
                                }
                            }                                                      
                        }
                    }
                    else
                    {
                        compStyle = ThemeManager.Instance.GetCustCordPointStyle(layerstringstyle);
                        // With no saved setting, the transparency comes from the map control's
                        // default symbol style, and only the upper bound is checked here.
                        if (compStyle != null && ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.Transparency <= 100.00)
                        {                            
                            double transparency = (100 - ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.Transparency) * 2.55;
                            transparency = Math.Ceiling(transparency);
                            compStyle.SymbolStyle.Color = Color.FromArgb(Convert.ToInt32(transparency), compStyle.SymbolStyle.Color);                           
                        }
                    }
                    if (compStyle != null)
                    {
                        // The override modifier carries the layer name and replaces the layer's
                        // feature styles with compStyle.
                        customModifier = new FeatureOverrideStyleModifier(layerNameTemp, compStyle);
                    }
                    //Replace layer modifiers
                    if (customModifier != null)
                    {
                        // Removes the existing override styles and clears all modifiers, so the
                        // new modifier is the only one on the layer.
                        mgrLayer.RemoveLayerOverrideStyles(customerLayer);
                        (customerLayer).Modifiers.Clear();
                        customerLayer.Modifiers.Append(customModifier);
                    }

                    dtUserSettings.Clear();
                    dtUserSettings.Dispose();
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                // Rethrows after the policy handles the error, so ApplySelectedLayers stops
                // processing the remaining checked files.
                throw;
            }
        }

        /// <summary>
        /// Custom Coordinate Form Load Event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CustomCoordinate_Load(object sender, EventArgs e)
        {
            this.PopulateCoordinateFile();
        }

        #region Dispose code
        protected override void Dispose(bool disposing)
        {
            // The components container owns imageList1, so disposing the container releases the
            // images too.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Builds the controls. imageList1 supplies the tree's check images: index 4 for
        /// indeterminate, 5 for unchecked and 6 for checked. Load is wired to
        /// MapControlCustomCoordinate_Load, and Click is wired to btn_Done_Click.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MapControlCustomCoordinate));
            this.btn_Done = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.CustomCordinateTreeView = new LANVARIO.Map.Controls.TriStateTreeView();
            this.SuspendLayout();
            // 
            // btn_Done
            // 
            this.btn_Done.Location = new System.Drawing.Point(338, 392);
            this.btn_Done.Name = "btn_Done";
            this.btn_Done.Size = new System.Drawing.Size(75, 23);
            this.btn_Done.TabIndex = 10;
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
            // CustomCordinateTreeView
            // 
            this.CustomCordinateTreeView.CheckBoxes = true;
            this.CustomCordinateTreeView.CheckedImageIndex = 6;
            this.CustomCordinateTreeView.FullRowSelect = true;
            this.CustomCordinateTreeView.ImageIndex = 7;
            this.CustomCordinateTreeView.ImageList = this.imageList1;
            this.CustomCordinateTreeView.IndeterminateImageIndex = 4;
            this.CustomCordinateTreeView.Location = new System.Drawing.Point(13, 9);
            this.CustomCordinateTreeView.Name = "CustomCordinateTreeView";
            this.CustomCordinateTreeView.SelectedImageIndex = 7;
            this.CustomCordinateTreeView.Size = new System.Drawing.Size(319, 406);
            this.CustomCordinateTreeView.TabIndex = 11;
            this.CustomCordinateTreeView.UncheckedImageIndex = 5;
            this.CustomCordinateTreeView.UseCustomImages = true;
            // 
            // MapControlCustomCoordinate
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(433, 430);
            this.Controls.Add(this.CustomCordinateTreeView);
            this.Controls.Add(this.btn_Done);
            this.Name = "MapControlCustomCoordinate";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Add Existing Files";
            this.Load += new System.EventHandler(this.MapControlCustomCoordinate_Load);
            this.ResumeLayout(false);
        }

        #endregion
    }
}

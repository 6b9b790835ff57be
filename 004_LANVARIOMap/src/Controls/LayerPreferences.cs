/*
 * Lets the user edit and store display preferences for each map layer and for each theme, label
 * and coordinate editor. On load it reads the default mapconfig.xml and the per-user
 * configuration, then builds a tree of layers grouped by geometry together with fixed theme
 * entries, and opens the remembered or first entry. Clicking an entry puts the matching editor
 * control in panelDisplay and records its kind in _layerprefrenceType. Save and OK switch on that
 * kind: theme editors save themselves and then MapConfigFileManager writes into _doc, while
 * ordinary feature layers are serialized as a SavedMapLayer into the user settings table. The
 * Default button sets that entry's apply flag to Default and reopens it, so the next editor is
 * built from defaults.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Persistence;
using MapInfo.Styles;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using LANVARIO.Map.View;

namespace LANVARIO.Map.Controls
{
	public class LayerPreferences : Form
	{
		private LayerControlManager _layerControlManager;

		/// <summary>
		/// Points at the live map except inside LoadDefaltLayer, which switches it to _defaultMap
		/// for two reads and then switches it back.
		/// </summary>
		private LayerManager _layerManager;

		private LayerOptions _layerOptions;

		/// <summary>
		/// Controls named cboCurrentSetting inside the current layer editor. Element 0 is cast to
		/// ComboBox: index 1 means labels on, and 0 means labels off. Every use checks Length
		/// first.
		/// </summary>
		private Control[] _labelOptionControls;

		/// <summary>
		/// Set to None each time an entry opens and then to that entry's editor kind.
		/// SaveLayerPreferrence switches on it, so None saves no editor.
		/// </summary>
		private LayerprefrenceType _layerprefrenceType;

		/// <summary>
		/// The live-map layer whose alias is the open entry's tag, set by
		/// LoadLayerPrefrenceSettings. It supplies the window title and is the input to
		/// LoadDefaltLayer.
		/// </summary>
		private FeatureLayer _selectedFeatureLayer;

		private LayerPrefrenceControl _layerVisibilityControl;

		private DataLabelSettings _dataLabelSettings;

		/// <summary>
		/// One field serves both Thematic Shading and Thematic Overlay. The ThemeType passed when
		/// it is built tells them apart.
		/// </summary>
		private LANVARIOThematicShading _lanvarioRangedTheme;

		private LANVARIODotDensityThemeControl _lanvarioDotDensity;

		private LANVARIOPieThemeControl _lanvarioPieThemeControl;

		/// <summary>
		/// Per-user configuration from the database, or _defaultDoc when the database returns null.
		/// Every MapConfigFileManager save call receives it.
		/// </summary>
		private XmlDocument _doc;

		/// <summary>
		/// Loaded from mapconfig.xml in the application folder. LoadDefaultPreference checks that
		/// its root has child nodes before switching a theme to defaults.
		/// </summary>
		private XmlDocument _defaultDoc;

		private MapConfigFileManager _mapConfigFileManager;

		/// <summary>
		/// Scratch values reused by the three classification loops in LoadLayerList.
		/// </summary>
		private GeometryColumn _geometryColumn;

		private FeatureLayer _tempFeatureLayer;

		/// <summary>
		/// The apply-preference fields below are passed to an editor when it is built and then
		/// reset to LayerPrefrence. A Default set by LoadDefaultPreference therefore affects only
		/// the next build of that editor.
		/// </summary>
		private LayerApplyPrefrence _applyPreference;

		private RangeApplyPrefrence _rangeApplyPrefrence;

		private OverlayApplyPrefrence _overlayApplyPrefrence;

		private PieChartApplyPrefrence _pieChartApplyPrefrence;

		private DotDensityApplyPrefrence _dotDensityApplyPrefrence;

		private DataLabelApplyPrefrence _dataLabelApplyPrefrence;

		private BranchLocationMapApplyPrefrence _branchLocationMapApplyPrefrence;

		private string _tempFeatureLayerString;

		private WorkspaceManager _workspaceManager;

		private BranchLocationStyle _branchLocationStyle;

		private GridAtlasStyle _gridAtlasStyle;

		private TimeIntervalStyle _timeIntervalStyle;

		/// <summary>
		/// Separate map loaded from the WKFS.mws workspace. LoadDefaltLayer removes it from the map
		/// factory and rebuilds it on each call.
		/// </summary>
		private MapInfo.Mapping.Map _defaultMap;

		/// <summary>
		/// True after Save so that OK does not save the same editor a second time. OK and each
		/// opened entry clear it.
		/// </summary>
		private bool _validateSavedButtonClicked;

		private MapControl _mapControl { get; set; }

		/// <summary>
		/// Tag of the open tree entry. It is either a layer alias or one of the fixed theme names
		/// compared in OpenDefaultPreferance.
		/// </summary>
		private string _checkedLayerName { get; set; }

		private IContainer components;

		private Button btnDefault;

		private Button btnSave;

		private Button btnOK;

		private Button btnCancel;

		private TriStateTreeView listBoxLayer;

		private ImageList imageList1;

		private Panel panelDisplay;

		private LANVARIO.Map.View.ProgressBar progressBar;

		public LayerPreferences(MapControl map)
		{
			// Exceptions here go to the ExceptionPolicy handler and are not rethrown, so the form
			// can still open. Most handlers below follow the same pattern.
			try
			{
				InitializeComponent();
				ShowIcon = false;
				_mapControl = map;
				_layerControlManager = new LayerControlManager(_mapControl);
				_layerManager = new LayerManager(_mapControl.Map.Map);
				_layerOptions = new LayerOptions();
				_workspaceManager = new WorkspaceManager(_mapControl);
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
		}

		private void LayerPreferences_Load(object sender, EventArgs e)
		{
			try
			{
				// LoadLayerList runs last, once _mapConfigFileManager and the XML documents exist.
				_mapConfigFileManager = new MapConfigFileManager(_mapControl);
				_defaultDoc = new XmlDocument();
				_defaultDoc.Load(Path.Combine(_mapControl.MapAppPath, "mapconfig.xml"));
				// The database copy takes priority. The default document is used only when this
				// call returns null.
				_doc = _mapControl.GetmapConfigSettingFromDB();
				if (_doc == null)
				{
					_doc = _defaultDoc;
				}
				LoadLayerList();
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			try
			{
				// If Save was pressed since the entry opened, its data is already stored and OK
				// skips saving again.
				if (!_validateSavedButtonClicked)
				{
					SaveLayerPreferrence();
				}
				_validateSavedButtonClicked = false;
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
			finally
			{
				// Close runs in finally, so the dialog closes even when saving throws.
				Close();
			}
		}

		private void btnSave_Click(object sender, EventArgs e)
		{
			try
			{
				_validateSavedButtonClicked = true;
				SaveLayerPreferrence();
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
		}

		private void btnDefault_Click(object sender, EventArgs e)
		{
			try
			{
				LoadDefaultPreference();
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
			finally
			{
				// Runs in finally so that the progress bar is hidden even when loading defaults
				// fails.
				SetProgressBarValue(100);
				HideProgressBar();
			}
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			try
			{
				Close();
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
			finally
			{
				Close();
			}
		}

		private void listBoxLayer_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
		{
			if (e.Node is TriStateTreeNode)
			{
				TriStateTreeNode selectedNode = e.Node as TriStateTreeNode;
				// Group nodes such as Themes and Misc have no Tag. Opening them only resets the
				// check marks and leaves the panel unchanged.
				OpenDefaultPreferance(selectedNode, false);
			}
		}

		private void SaveLayerPreferrence()
		{
			try
			{
				// The bar's text is toggled between Loading and Saving by string replacement.
				// OpenDefaultPreferance swaps it back.
				progressBar.ProgressBarText = progressBar.ProgressBarText.Replace("Loading", "Saving");
				switch (_layerprefrenceType)
				{
				// In each case the editor saves first and then the matching MapConfigFileManager
				// method writes into _doc. Cases with a null editor skip both steps.
				case LayerprefrenceType.DataLabel:
					if (_dataLabelSettings != null)
					{
						_dataLabelSettings.SaveChanges();
						_mapConfigFileManager.SaveDefaultDataLabelSettings(_doc);
					}
					break;
				case LayerprefrenceType.RangedTheme:
					if (_lanvarioRangedTheme != null)
					{
						_lanvarioRangedTheme.SaveThemeSettingsInMapConfigXML();
						_mapConfigFileManager.SaveDefaultRangeThemeColourList(_doc);
					}
					break;
				case LayerprefrenceType.OverlayTheme:
					// Shares the editor field with RangedTheme but writes the overlay fill style
					// list instead of the range colour list.
					if (_lanvarioRangedTheme != null)
					{
						_lanvarioRangedTheme.SaveThemeSettingsInMapConfigXML();
						_mapConfigFileManager.SaveDefaultOverlayThemeFillStyleList(_doc);
					}
					break;
				case LayerprefrenceType.FixedLayer:
					// Only ordinary feature layers take this path. They are stored per user in the
					// database, and the legend is then reloaded.
					if (_layerVisibilityControl != null)
					{
						progressBar.Visible = true;
						ShowProgressBar();
						SavedMapLayerPrerence();
						SetProgressBarValue(70);
						_mapControl.RefreshLoadLegend();
						SetProgressBarValue(100);
						HideProgressBar();
					}
					break;
				case LayerprefrenceType.DotDensity:
					_lanvarioDotDensity.SaveDotDensitySettings();
					_mapConfigFileManager.SaveDefaultDotDensitySettings(_doc);
					// When the dot density value is not a number this returns early. The
					// remembered tree node is then left unchanged.
					if (!_lanvarioDotDensity.isNumber)
					{
						return;
					}
					break;
				case LayerprefrenceType.PieTheme:
					_lanvarioPieThemeControl.SavePieSettings();
					_mapConfigFileManager.SaveDefaultPieChartSettings(_doc);
					break;
				case LayerprefrenceType.BranchLocationMap:
					if (_branchLocationStyle != null)
					{
						_branchLocationStyle.SaveBranchLocationStyle();
						_mapConfigFileManager.SaveBranchLocationSettings(_doc);
					}
					break;
				case LayerprefrenceType.GridAtlasMap:
					if (_gridAtlasStyle != null)
					{
						_gridAtlasStyle.SaveGridAtlasSettings();
						_mapConfigFileManager.SaveGridAtlasSettings(_doc);
					}
					break;
				case LayerprefrenceType.TimeIntervalMap:
					if (_timeIntervalStyle != null)
					{
						_timeIntervalStyle.SaveTimeScaleSettings();
						_mapConfigFileManager.SaveTimeScaleSettings(_doc);
					}
					break;
				case LayerprefrenceType.CustomCoordinate:
					// No editor save runs here. The coordinate editor lives in ThemeManager, and
					// only the symbol style settings are written.
					if (ThemeManager.Instance.custCoord != null)
					{
						_mapConfigFileManager.SaveCustCoordSymbolStyleSettings(_doc);
					}
					break;
				}
				// The selected node is kept in MapState so that LoadLayerList reselects it the
				// next time the dialog opens.
				TriStateTreeNode selectedNode = listBoxLayer.SelectedNode as TriStateTreeNode;
				if (selectedNode != null)
				{
					MapState.LayerpreferanceDefaultNode = selectedNode;
				}
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
		}

		/// <summary>
		/// Builds a SavedMapLayer from the layer editor and the live layer's flags, serializes it
		/// to XML, and stores it under the current user and the layer's alias.
		/// </summary>
		private void SavedMapLayerPrerence()
		{
			try
			{
				// _checkedLayerName is the node's tag, which is the layer alias, so the lookup
				// goes by alias.
				FeatureLayer featureLayer = _mapControl.Map.Map.Layers[_checkedLayerName] as FeatureLayer;
				LayerManager layerManager = new LayerManager(_mapControl.Map.Map);
				// The label layer is used only to decide whether the label combo is read or reset
				// to index 0.
				LabelLayer labelLayer = layerManager.GetLabelLayer("Labels", true);
				LabelSource labelSource = null;
				string empty = string.Empty;
				SavedMapLayer savedMapLayer = new SavedMapLayer();
				savedMapLayer.Enabled = _layerVisibilityControl.VisibilityChecked;
				savedMapLayer.VisibleRangeEnabled = _layerVisibilityControl.VisibleRangeChecked;
				savedMapLayer.VisibleRange = _layerVisibilityControl.VisibleRange;
				SavedMapStyleOverride value = null;
				Style layerStyle = _layerVisibilityControl.LayerStyle;
				SetProgressBarValue(10);
				if (layerStyle != null)
				{
					// The editor's style is wrapped in a CompositeStyle inside an unnamed
					// FeatureOverrideStyleModifier, which is the form SavedMapStyleOverride takes.
					FeatureOverrideStyleModifier modifier = new FeatureOverrideStyleModifier((string)null, new CompositeStyle(layerStyle));
					value = new SavedMapStyleOverride(modifier);
					savedMapLayer.StyleOverride = value;
				}
				savedMapLayer.LayerName = featureLayer.Name;
				savedMapLayer.LayerAlias = featureLayer.Alias;
				savedMapLayer.LayerType = featureLayer.Type;
				// Selectable and Editable stay false unless LayerHelper reports that the layer
				// carries the property, in which case its value is copied.
				savedMapLayer.Selectable = false;
				if (LayerHelper.HasSelectable(featureLayer))
				{
					savedMapLayer.Selectable = LayerHelper.GetSelectable(featureLayer);
				}
				savedMapLayer.Editable = false;
				if (LayerHelper.HasEditable(featureLayer))
				{
					savedMapLayer.Editable = LayerHelper.GetEditable(featureLayer);
				}
				// Combo index 1 turns on both the label visibility and the label source. Any other
				// index turns both off.
				if (featureLayer != null && _labelOptionControls.Length != 0)
				{
					if (labelLayer != null)
					{
						labelSource = _layerVisibilityControl.LabelSource;
						if (labelSource != null)
						{
							savedMapLayer.LabelSource = new SavedMapLabelSource(labelSource);
							if (savedMapLayer.LabelSource != null)
							{
								if ((_labelOptionControls[0] as ComboBox).SelectedIndex == 1)
								{
									savedMapLayer.LabelSource.LabelProperties.Visibility.Enabled = true;
									savedMapLayer.LabelSource.Enabled = true;
								}
								else
								{
									savedMapLayer.LabelSource.LabelProperties.Visibility.Enabled = false;
									savedMapLayer.LabelSource.Enabled = false;
								}
							}
						}
					}
					else
					{
						(_labelOptionControls[0] as ComboBox).SelectedIndex = 0;
					}
				}
				empty = string.Empty;
				// The serialized bytes are turned into a string by MapState. That string is saved
				// with the user id and alias, an empty string and 0.
				using (MemoryStream memoryStream = new MemoryStream())
				{
					XmlSerializer xmlSerializer = new XmlSerializer(typeof(SavedMapLayer));
					xmlSerializer.Serialize(memoryStream, savedMapLayer);
					empty = MapState.UTF8ByteArrayToString(memoryStream.ToArray());
					memoryStream.Flush();
					memoryStream.Close();
				}
				SQLDBManager.Instance.SaveUsersSettings(empty, _mapControl.CurrentUser.Id, featureLayer.Alias, string.Empty, 0);
			}
			catch (Exception exception)
			{
				// Handled here and rethrown. SaveLayerPreferrence's catch receives it too, and the
				// later FixedLayer progress and legend steps do not run.
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
				throw;
			}
		}

		/// <summary>
		/// Stores the same kind of record as SavedMapLayerPrerence. It leaves Enabled, the visible
		/// range and the label source unset.
		/// </summary>
		private void SavedCoordinateLayerPrerence()
		{
			try
			{
				FeatureLayer featureLayer = _mapControl.Map.Map.Layers[_checkedLayerName] as FeatureLayer;
				new LayerManager(_mapControl.Map.Map);
				string empty = string.Empty;
				SavedMapLayer savedMapLayer = new SavedMapLayer();
				SavedMapStyleOverride value = null;
				Style layerStyle = _layerVisibilityControl.LayerStyle;
				SetProgressBarValue(10);
				if (layerStyle != null)
				{
					FeatureOverrideStyleModifier modifier = new FeatureOverrideStyleModifier((string)null, new CompositeStyle(layerStyle));
					value = new SavedMapStyleOverride(modifier);
					savedMapLayer.StyleOverride = value;
				}
				savedMapLayer.LayerName = featureLayer.Name;
				savedMapLayer.LayerAlias = featureLayer.Alias;
				savedMapLayer.LayerType = featureLayer.Type;
				savedMapLayer.Selectable = false;
				if (LayerHelper.HasSelectable(featureLayer))
				{
					savedMapLayer.Selectable = LayerHelper.GetSelectable(featureLayer);
				}
				savedMapLayer.Editable = false;
				if (LayerHelper.HasEditable(featureLayer))
				{
					savedMapLayer.Editable = LayerHelper.GetEditable(featureLayer);
				}
				empty = string.Empty;
				using (MemoryStream memoryStream = new MemoryStream())
				{
					XmlSerializer xmlSerializer = new XmlSerializer(typeof(SavedMapLayer));
					xmlSerializer.Serialize(memoryStream, savedMapLayer);
					empty = MapState.UTF8ByteArrayToString(memoryStream.ToArray());
					memoryStream.Flush();
					memoryStream.Close();
				}
				SQLDBManager.Instance.SaveUsersSettings(empty, _mapControl.CurrentUser.Id, featureLayer.Alias, string.Empty, 0);
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
				throw;
			}
		}

		/// <summary>
		/// DoEvents lets the bar paint before the work that follows occupies the UI thread.
		/// </summary>
		private void ShowProgress()
		{
			progressBar.BringToFront();
			progressBar.Value = 1;
			progressBar.Show();
			Application.DoEvents();
		}

		/// <summary>
		/// Invoke runs ShowProgress on the thread that owns the form and waits for it to finish.
		/// </summary>
		private void ShowProgressBar()
		{
			ShowProgressDelegate method = ShowProgress;
			Invoke(method);
		}

		/// <summary>
		/// Resets the value to 0 and hides the bar, then pumps messages so the change shows at
		/// once.
		/// </summary>
		private void HideProgressBar()
		{
			progressBar.SendToBack();
			progressBar.Value = 0;
			progressBar.Hide();
			Application.DoEvents();
		}

		private void SetProgressBarValue(int value)
		{
			progressBar.Value = value;
		}

		/// <summary>
		/// Walks every entry in the selected data labels and returns true if any key matches.
		/// Errors are logged and give false.
		/// </summary>
		public bool IsLabelLayerExist(int key)
		{
			bool result = false;
			try
			{
				foreach (KeyValuePair<int, DemogVars> item in CustomLabelHelper.Instance.SeletedDataLabel)
				{
					if (item.Key == key)
					{
						result = true;
					}
				}
				return result;
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
				return result;
			}
		}

		/// <summary>
		/// Builds and shows the editor for a tree entry, chosen by comparing the node's tag with
		/// fixed names. Any other tag except User Defined Features is treated as a feature layer
		/// alias.
		/// </summary>
		private void OpenDefaultPreferance(TriStateTreeNode SelectedNode, bool defaultoption)
		{
			try
			{
				progressBar.Visible = true;
				ShowProgressBar();
				SetProgressBarValue(50);
				_validateSavedButtonClicked = false;
				// A node with no tag, or the User Defined Features tag, leaves the type as None,
				// so a later save stores nothing.
				_layerprefrenceType = LayerprefrenceType.None;
				progressBar.ProgressBarText = progressBar.ProgressBarText.Replace("Saving", "Loading");
				// Clears the check on the top-level nodes, then checks the opened node.
				Array.ForEach(listBoxLayer.Nodes.OfType<TriStateTreeNode>().ToArray(), delegate(TriStateTreeNode treenode)
				{
					treenode.Checked = false;
				});
				TriStateTreeNode triStateTreeNode = SelectedNode;
				triStateTreeNode.Checked = true;
				if (triStateTreeNode.Tag != null)
				{
					_checkedLayerName = triStateTreeNode.Tag.ToString();
					triStateTreeNode.SelectedImageIndex = 10;
					if (_checkedLayerName == "Thematic Shading")
					{
						// The current apply flags are passed in before they are reset. For
						// example, Default on Thematic Shading passes RangeApplyPrefrence.Default
						// here once, and the next opening passes LayerPrefrence.
						_lanvarioRangedTheme = new LANVARIOThematicShading(ThemeType.Range, _mapControl, _rangeApplyPrefrence, _overlayApplyPrefrence);
						_rangeApplyPrefrence = RangeApplyPrefrence.LayerPrefrence;
						_overlayApplyPrefrence = OverlayApplyPrefrence.LayerPrefrence;
						// The panel holds one editor at a time, so the previous one is cleared out
						// before the new one is added.
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
							panelDisplay.Controls.Remove(_lanvarioRangedTheme);
						}
						panelDisplay.Controls.Add(_lanvarioRangedTheme);
						_layerprefrenceType = LayerprefrenceType.RangedTheme;
						btnDefault.Enabled = true;
						btnCancel.Enabled = true;
						Text = "Layer Preferences - Thematic Shading";
					}
					else if (_checkedLayerName == "Thematic Overlay")
					{
						_lanvarioRangedTheme = new LANVARIOThematicShading(ThemeType.Overlay, _mapControl, _rangeApplyPrefrence, _overlayApplyPrefrence);
						_rangeApplyPrefrence = RangeApplyPrefrence.LayerPrefrence;
						_overlayApplyPrefrence = OverlayApplyPrefrence.LayerPrefrence;
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
							panelDisplay.Controls.Remove(_lanvarioRangedTheme);
						}
						panelDisplay.Controls.Add(_lanvarioRangedTheme);
						_layerprefrenceType = LayerprefrenceType.OverlayTheme;
						btnDefault.Enabled = true;
						btnCancel.Enabled = true;
						Text = "Layer Preferences - Thematic Overlay";
					}
					else if (_checkedLayerName == "Dot Density")
					{
						_lanvarioDotDensity = new LANVARIODotDensityThemeControl(_mapControl, _dotDensityApplyPrefrence);
						_dotDensityApplyPrefrence = DotDensityApplyPrefrence.LayerPrefrence;
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
							panelDisplay.Controls.Remove(_lanvarioDotDensity);
						}
						panelDisplay.Controls.Add(_lanvarioDotDensity);
						_layerprefrenceType = LayerprefrenceType.DotDensity;
						btnDefault.Enabled = true;
						btnCancel.Enabled = true;
						Text = "Layer Preferences - Dot Density";
					}
					else if (_checkedLayerName == "Pie Theme")
					{
						_lanvarioPieThemeControl = new LANVARIOPieThemeControl(_mapControl, _pieChartApplyPrefrence);
						_pieChartApplyPrefrence = PieChartApplyPrefrence.LayerPrefrence;
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
							panelDisplay.Controls.Remove(_lanvarioPieThemeControl);
						}
						panelDisplay.Controls.Add(_lanvarioPieThemeControl);
						_layerprefrenceType = LayerprefrenceType.PieTheme;
						btnDefault.Enabled = true;
						btnCancel.Enabled = true;
						Text = "Layer Preferences - Pie Theme";
					}
					else if (_checkedLayerName == "Data Labels")
					{
						_dataLabelSettings = new DataLabelSettings(_mapControl, _dataLabelApplyPrefrence);
						_dataLabelApplyPrefrence = DataLabelApplyPrefrence.LayerPrefrence;
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
							panelDisplay.Controls.Remove(_dataLabelSettings);
						}
						panelDisplay.Controls.Add(_dataLabelSettings);
						_layerprefrenceType = LayerprefrenceType.DataLabel;
						btnDefault.Enabled = true;
						btnCancel.Enabled = true;
						Text = "Layer Preferences - Data Labels";
					}
					else if (_checkedLayerName == "Custom Coordinates")
					{
						// The coordinate editor is kept in ThemeManager and reused across
						// openings. While it is shown, Default and Cancel are disabled.
						ThemeManager.Instance.custCoordApplyPrefrence = CustomCoordinateApplyPrefrence.LayerPrefrence;
						if (ThemeManager.Instance.custCoord == null)
						{
							ThemeManager.Instance.custCoord = new CustomCoordinate(_mapControl);
						}
						ThemeManager.Instance.custCoord.PopulateCoordinateFile();
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
							panelDisplay.Controls.Remove(ThemeManager.Instance.custCoord);
						}
						panelDisplay.Controls.Add(ThemeManager.Instance.custCoord);
						_layerprefrenceType = LayerprefrenceType.CustomCoordinate;
						btnDefault.Enabled = false;
						btnCancel.Enabled = false;
						Text = "Layer Preferences - Custom Coordinates";
					}
					else if (_checkedLayerName == "Location Maps")
					{
						_branchLocationStyle = new BranchLocationStyle(_branchLocationMapApplyPrefrence);
						_branchLocationMapApplyPrefrence = BranchLocationMapApplyPrefrence.LayerPrefrence;
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
							panelDisplay.Controls.Remove(_branchLocationStyle);
						}
						panelDisplay.Controls.Add(_branchLocationStyle);
						_layerprefrenceType = LayerprefrenceType.BranchLocationMap;
						btnDefault.Enabled = true;
						btnCancel.Enabled = true;
						Text = "Layer Preferences - Location Maps";
					}
					else if (_checkedLayerName == "Time Interval Maps")
					{
						// Time Interval and Grid Atlas have no apply flag. Default just rebuilds a
						// fresh control for them.
						_timeIntervalStyle = new TimeIntervalStyle();
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
							panelDisplay.Controls.Remove(_timeIntervalStyle);
						}
						panelDisplay.Controls.Add(_timeIntervalStyle);
						_layerprefrenceType = LayerprefrenceType.TimeIntervalMap;
						btnDefault.Enabled = true;
						btnCancel.Enabled = true;
						Text = "Layer Preferences - Time Interval Maps";
					}
					else if (_checkedLayerName == "Grid Atlas Maps")
					{
						_gridAtlasStyle = new GridAtlasStyle();
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
							panelDisplay.Controls.Remove(_gridAtlasStyle);
						}
						panelDisplay.Controls.Add(_gridAtlasStyle);
						_layerprefrenceType = LayerprefrenceType.GridAtlasMap;
						btnDefault.Enabled = true;
						btnCancel.Enabled = true;
						Text = "Layer Preferences - Grid Atlas Maps";
					}
					else if (_checkedLayerName != "User Defined Features")
					{
						_layerVisibilityControl = new LayerPrefrenceControl();
						// Looks up the label combo inside the new editor, including nested
						// controls. An empty array makes the label steps elsewhere skip.
						_labelOptionControls = _layerVisibilityControl.Controls.Find("cboCurrentSetting", searchAllChildren: true);
						if (panelDisplay.Controls.Count > 0)
						{
							panelDisplay.Controls.Clear();
						}
						panelDisplay.Controls.Add(_layerVisibilityControl);
						btnDefault.Enabled = true;
						btnCancel.Enabled = true;
						// Saved user settings take priority. The workspace defaults are loaded
						// only when none were applied, which also covers Default mode because that
						// returns false.
						if (!LoadLayerPrefrenceSettings(_mapControl.Map.Map, _checkedLayerName) && _selectedFeatureLayer != null)
						{
							LoadDefaltLayer(_selectedFeatureLayer, triStateTreeNode.Checked);
						}
						// Reset after loading, so Default mode applies to only one opening.
						_applyPreference = LayerApplyPrefrence.LayerPrefrence;
						_layerprefrenceType = LayerprefrenceType.FixedLayer;
						if (!string.IsNullOrEmpty(_checkedLayerName))
						{
							Text = "Layer Preferences - " + _selectedFeatureLayer.Name;
						}
						// The STATE layer's visibility is forced on and the checkbox is locked.
						if (_checkedLayerName == "STATE")
						{
							_layerVisibilityControl.VisibilityChecked = true;
							_layerVisibilityControl.VisibilityEnabled = false;
						}
					}
				}
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
			finally
			{
				SetProgressBarValue(100);
				HideProgressBar();
			}
		}

		/// <summary>
		/// Sets the selected entry's apply flag to Default and reopens it, so the editor is rebuilt
		/// from defaults rather than from saved settings.
		/// </summary>
		private void LoadDefaultPreference()
		{
			try
			{
				progressBar.Visible = true;
				ShowProgressBar();
				SetProgressBarValue(20);
				TriStateTreeNode triStateTreeNode = listBoxLayer.SelectedNode as TriStateTreeNode;
				string text = string.Empty;
				XmlElement xmlElement = null;
				if (_defaultDoc != null)
				{
					xmlElement = _defaultDoc.DocumentElement;
				}
				if (triStateTreeNode != null)
				{
					if (triStateTreeNode.Tag != null)
					{
						text = triStateTreeNode.Tag.ToString();
					}
					if (text == "Thematic Shading")
					{
						// Theme defaults are used only when the default document's root has
						// children. Data Labels and Location Maps switch without this check.
						if (xmlElement.HasChildNodes)
						{
							_rangeApplyPrefrence = RangeApplyPrefrence.Default;
						}
					}
					else if (text == "Thematic Overlay")
					{
						if (xmlElement.HasChildNodes)
						{
							_overlayApplyPrefrence = OverlayApplyPrefrence.Default;
						}
					}
					else if (text == "Dot Density")
					{
						if (xmlElement.HasChildNodes)
						{
							_dotDensityApplyPrefrence = DotDensityApplyPrefrence.Default;
						}
					}
					else if (text == "Pie Theme")
					{
						if (xmlElement.HasChildNodes)
						{
							_pieChartApplyPrefrence = PieChartApplyPrefrence.Default;
						}
					}
					else if (text == "Data Labels")
					{
						_dataLabelApplyPrefrence = DataLabelApplyPrefrence.Default;
					}
					else if (text == "Location Maps")
					{
						_branchLocationMapApplyPrefrence = BranchLocationMapApplyPrefrence.Default;
					}
					else
					{
						SetProgressBarValue(50);
						// Feature layers switch to Default only when a layer editor exists. The
						// listed names have no per-layer flag.
						if (text != "User Defined Features" && text != "Grid Atlas Maps" && text != "Time Interval Maps" && text != "Custom Coordinates" && _layerVisibilityControl != null)
						{
							_applyPreference = LayerApplyPrefrence.Default;
						}
					}
					SetProgressBarValue(70);
					// Remembered before reopening, as Save does, so the next dialog opening
					// returns to this entry.
					MapState.LayerpreferanceDefaultNode = triStateTreeNode;
					OpenDefaultPreferance(triStateTreeNode, defaultoption: true);
					SetProgressBarValue(90);
					panelDisplay.Refresh();
					panelDisplay.Invalidate();
				}
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
		}

		/// <summary>
		/// Fills the layer editor from the same layer, found by alias, in a map freshly loaded from
		/// the WKFS.mws workspace under MapDataPath.
		/// </summary>
		public void LoadDefaltLayer(FeatureLayer selectedFeatureLayer, bool isChecked)
		{
			try
			{
				if (selectedFeatureLayer != null && selectedFeatureLayer.Table != null)
				{
					_ = _mapControl.MapDataPath;
					if (_mapControl != null)
					{
						_ = _mapControl.MapDataPath;
					}
					// The previous default map is removed from the map factory first, so each call
					// works on a newly loaded workspace.
					if (_defaultMap != null)
					{
						Session.Current.MapFactory.Remove(_defaultMap);
						_defaultMap = null;
					}
					if (_defaultMap == null)
					{
						_defaultMap = Session.Current.MapFactory.CreateEmptyMap("DefaultMap", "DefaultMapAlias", new Size(400, 400));
						WorkSpaceLoader workSpaceLoader = new WorkSpaceLoader(_mapControl.MapDataPath + "\\WKFS.mws");
						workSpaceLoader.Load(_defaultMap);
					}
					FeatureLayer featureLayer = _defaultMap.Layers[selectedFeatureLayer.Alias] as FeatureLayer;
					// GetLayerStyle and GetLabelSource read from _defaultMap while this is set. It
					// is set back to the live map at the end of the block.
					_layerManager.Map = _defaultMap;
					DistanceUnit unit = _mapControl.Map.Map.Zoom.Unit;
					if (_layerVisibilityControl != null)
					{
						_layerVisibilityControl.VisibleRange = featureLayer.VisibleRange;
						_layerVisibilityControl.VisibilityChecked = featureLayer.Enabled;
						_layerVisibilityControl.VisibleRangeChecked = featureLayer.VisibleRangeEnabled;
						_layerVisibilityControl.LayerStyle = _layerManager.GetLayerStyle(featureLayer);
						_layerVisibilityControl.LabelSource = _layerManager.GetLabelSource(featureLayer);
						// The label option is reset to LabelOption.None rather than taken from the
						// workspace.
						if (_labelOptionControls.Length != 0)
						{
							(_labelOptionControls[0] as ComboBox).SelectedItem = LabelOption.None;
						}
						// The live map's zoom unit is copied only when the visible range is
						// zoom-based.
						if (_layerVisibilityControl.VisibleRange.Type == VisibleRangeType.Zoom)
						{
							_layerVisibilityControl.ZoomDistanceUnit = unit;
						}
						_layerVisibilityControl.Map = _defaultMap;
						_layerManager.Map = _mapControl.Map.Map;
					}
				}
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
			}
		}

		/// <summary>
		/// Rebuilds the tree in this group order: Points, Lines, Boundaries, Misc, Themes, and
		/// Premium Mapping Module only when the user's licence allows it. It then selects and opens
		/// the remembered node, or else the first point layer.
		/// </summary>
		private void LoadLayerList()
		{
			try
			{
				listBoxLayer.Nodes.Clear();
				TriStateTreeNode triStateTreeNode = null;
				TriStateTreeNode triStateTreeNode2 = new TriStateTreeNode("Themes");
				triStateTreeNode2.IsContainer = true;
				TriStateTreeNode triStateTreeNode3 = new TriStateTreeNode("Misc");
				triStateTreeNode3.IsContainer = true;
				TriStateTreeNode triStateTreeNode4 = new TriStateTreeNode("Points");
				triStateTreeNode4.IsContainer = true;
				TriStateTreeNode triStateTreeNode5 = new TriStateTreeNode("Boundaries");
				triStateTreeNode5.IsContainer = true;
				TriStateTreeNode triStateTreeNode6 = new TriStateTreeNode("Lines");
				triStateTreeNode6.IsContainer = true;
				TriStateTreeNode triStateTreeNode7 = new TriStateTreeNode("Premium Mapping Module");
				triStateTreeNode = new TriStateTreeNode("Location Maps");
				triStateTreeNode7.Nodes.Add(triStateTreeNode);
				triStateTreeNode.Tag = "Location Maps";
				triStateTreeNode = new TriStateTreeNode("Grid Atlas Maps");
				triStateTreeNode7.Nodes.Add(triStateTreeNode);
				triStateTreeNode.Tag = "Grid Atlas Maps";
				triStateTreeNode = new TriStateTreeNode("Time Interval Maps");
				triStateTreeNode7.Nodes.Add(triStateTreeNode);
				triStateTreeNode.Tag = "Time Interval Maps";
				triStateTreeNode7.IsContainer = true;
				MapLayerFilterFactory.FilterByLayerType(LayerType.GridCell, LayerType.Normal);
				List<TriStateTreeNode> list = new List<TriStateTreeNode>();
				// Each pass keeps GridCell and Normal layers other than User Defined Features,
				// finds them by alias in the live map, and classifies them by the predominant
				// geometry of column 0. Layers of any other geometry appear in no group.
				foreach (IMapLayer item in MapState.DefaultMapLayer1)
				{
					if (item.Type != LayerType.GridCell && item.Type != LayerType.Normal)
					{
						continue;
					}
					if (item.Alias == "User Defined Features")
					{
						continue;
					}
					_tempFeatureLayer = _mapControl.Map.Map.Layers[item.Alias] as FeatureLayer;
					if (_tempFeatureLayer != null)
					{
						_geometryColumn = (_tempFeatureLayer.Table.TableInfo.Columns[0] as GeometryColumn);
						if (_geometryColumn != null && (_geometryColumn.PredominantGeometryType.ToString() == "Point" || _geometryColumn.PredominantGeometryType.ToString() == "MultiPoint"))
						{
							_tempFeatureLayerString = _tempFeatureLayer.Name.Trim();
							triStateTreeNode = new TriStateTreeNode(_tempFeatureLayerString);
							// The tag is the trimmed alias, and OpenDefaultPreferance uses it to
							// look the layer up. The text shows the trimmed name.
							triStateTreeNode.Tag = _tempFeatureLayer.Alias.Trim();
							triStateTreeNode.ForeColor = Color.Blue;
							triStateTreeNode.ToolTipText = _tempFeatureLayerString;
							triStateTreeNode.Text = _tempFeatureLayerString;
							triStateTreeNode4.Nodes.Add(triStateTreeNode);
						}
					}
				}
				list.Add(triStateTreeNode4);
				foreach (IMapLayer item2 in MapState.DefaultMapLayer1)
				{
					if (item2.Type != LayerType.GridCell && item2.Type != LayerType.Normal)
					{
						continue;
					}
					if (item2.Alias == "User Defined Features")
					{
						continue;
					}
					_tempFeatureLayer = _mapControl.Map.Map.Layers[item2.Alias] as FeatureLayer;
					if (_tempFeatureLayer != null)
					{
						_geometryColumn = (_tempFeatureLayer.Table.TableInfo.Columns[0] as GeometryColumn);
						if (_geometryColumn != null && (_geometryColumn.PredominantGeometryType.ToString() == "MultiCurve" || _geometryColumn.PredominantGeometryType.ToString() == "Curve"))
						{
							_tempFeatureLayerString = _tempFeatureLayer.Name.Trim();
							triStateTreeNode = new TriStateTreeNode(_tempFeatureLayerString);
							triStateTreeNode.Tag = _tempFeatureLayer.Alias.Trim();
							triStateTreeNode.ForeColor = Color.Blue;
							triStateTreeNode.ToolTipText = _tempFeatureLayerString;
							triStateTreeNode.Text = _tempFeatureLayerString;
							triStateTreeNode6.Nodes.Add(triStateTreeNode);
						}
					}
				}
				list.Add(triStateTreeNode6);
				foreach (IMapLayer item3 in MapState.DefaultMapLayer1)
				{
					if (item3.Type != LayerType.GridCell && item3.Type != LayerType.Normal)
					{
						continue;
					}
					if (item3.Alias == "User Defined Features")
					{
						continue;
					}
					_tempFeatureLayer = (_mapControl.Map.Map.Layers[item3.Alias] as FeatureLayer);
					if (_tempFeatureLayer != null)
					{
						_geometryColumn = (_tempFeatureLayer.Table.TableInfo.Columns[0] as GeometryColumn);
						// Polygon layers are marked as containers, unlike point and line layers.
						if (_geometryColumn != null && (_geometryColumn.PredominantGeometryType.ToString() == "Polygon" || _geometryColumn.PredominantGeometryType.ToString() == "MultiPolygon"))
						{
							_tempFeatureLayerString = _tempFeatureLayer.Name.Trim();
							triStateTreeNode = new TriStateTreeNode(_tempFeatureLayerString);
							triStateTreeNode.Tag = _tempFeatureLayer.Alias.Trim();
							triStateTreeNode.IsContainer = true;
							triStateTreeNode.ForeColor = Color.Blue;
							triStateTreeNode.ToolTipText = _tempFeatureLayerString;
							triStateTreeNode.Text = _tempFeatureLayerString;
							triStateTreeNode5.Nodes.Add(triStateTreeNode);
						}
					}
				}
				list.Add(triStateTreeNode5);
				triStateTreeNode = new TriStateTreeNode("LANVARIOThemeLayer");
				// Theme tags are the fixed names matched in OpenDefaultPreferance and
				// LoadDefaultPreference. The node name passed to the constructor differs from the
				// tag.
				triStateTreeNode.Tag = "Thematic Shading";
				triStateTreeNode.ForeColor = Color.Blue;
				triStateTreeNode.ToolTipText = "Thematic Shading";
				triStateTreeNode.Text = "Thematic Shading";
				triStateTreeNode2.Nodes.Add(triStateTreeNode);
				triStateTreeNode = new TriStateTreeNode("LANVARIOTempThematicOverlayLayer");
				triStateTreeNode.Tag = "Thematic Overlay";
				triStateTreeNode.ForeColor = Color.Blue;
				triStateTreeNode.ToolTipText = "Thematic Overlay";
				triStateTreeNode.Text = "Thematic Overlay";
				triStateTreeNode2.Nodes.Add(triStateTreeNode);
				triStateTreeNode = new TriStateTreeNode("LANVARIOTempDotDensityLayer");
				triStateTreeNode.Tag = "Dot Density";
				triStateTreeNode.ForeColor = Color.Blue;
				triStateTreeNode.ToolTipText = "Dot Density";
				triStateTreeNode.Text = "Dot Density";
				triStateTreeNode2.Nodes.Add(triStateTreeNode);
				triStateTreeNode = new TriStateTreeNode("PieTheme");
				triStateTreeNode.Tag = "Pie Theme";
				triStateTreeNode.ForeColor = Color.Blue;
				triStateTreeNode.ToolTipText = "Pie Theme";
				triStateTreeNode.Text = "Pie Theme";
				triStateTreeNode2.Nodes.Add(triStateTreeNode);
				triStateTreeNode = new TriStateTreeNode("LANVARIODataLabelLayer");
				triStateTreeNode.Tag = "Data Labels";
				triStateTreeNode.ForeColor = Color.Blue;
				triStateTreeNode.ToolTipText = "Data Labels";
				triStateTreeNode.Text = "Data Labels";
				triStateTreeNode3.Nodes.Add(triStateTreeNode);
				triStateTreeNode = new TriStateTreeNode("Custom Coordinates");
				triStateTreeNode.Tag = "Custom Coordinates";
				triStateTreeNode.ForeColor = Color.Blue;
				triStateTreeNode.ToolTipText = "Custom Coordinates";
				triStateTreeNode.Text = "Custom Coordinates";
				triStateTreeNode3.Nodes.Add(triStateTreeNode);
				list.Add(triStateTreeNode3);
				list.Add(triStateTreeNode2);
				if (ThemeManager.Instance.MapControl.CurrentUser.IsPremimumMapLicensned)
				{
					list.Add(triStateTreeNode7);
				}
				listBoxLayer.Nodes.AddRange(list.ToArray());
				listBoxLayer.SelectedImageIndex = 10;
				listBoxLayer.HotTracking = true;
				listBoxLayer.ExpandAll();
				if (MapState.LayerpreferanceDefaultNode != null)
				{
					TriStateTreeNode layerpreferanceDefaultNode = MapState.LayerpreferanceDefaultNode;
					// The stored node is found again by its parent's index and its own index in
					// the new list. This assumes groups and layers sit at the same positions as
					// when it was stored.
					listBoxLayer.SelectedNode = list[layerpreferanceDefaultNode.Parent.Index].Nodes[layerpreferanceDefaultNode.Index];
					layerpreferanceDefaultNode.ImageIndex = 10;
					listBoxLayer.SelectedImageIndex = 10;
				}
				else
				{
					// With nothing remembered, the first child of the first group (Points) is
					// selected.
					listBoxLayer.SelectedNode = list[0].Nodes[0];
				}
				TriStateTreeNode triStateTreeNode8 = listBoxLayer.SelectedNode as TriStateTreeNode;
				if (triStateTreeNode8 != null)
				{
					listBoxLayer.SelectedNode.SelectedImageIndex = 10;
					OpenDefaultPreferance(triStateTreeNode8, defaultoption: false);
				}
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
				// Rethrown into the Load handler, which logs it, so the dialog still opens.
				throw;
			}
		}

		/// <summary>
		/// Applies the current user's saved record for a layer to the layer editor. It returns true
		/// only when a record was found and deserialized, and false in Default mode or when no row
		/// holds any text.
		/// </summary>
		private bool LoadLayerPrefrenceSettings(MapInfo.Mapping.Map map, string Openlayer)
		{
			Logger.Write($"{MethodBase.GetCurrentMethod().ReflectedType}.{MethodBase.GetCurrentMethod()}");
			SavedMapLayer savedMapLayer = null;
			bool result = false;
			try
			{
				_layerVisibilityControl.Map = map;
				LayerManager layerManager = new LayerManager(map);
				layerManager.GetLabelLayer("Labels", true);
				LabelSource labelSource = null;
				// Set before the Default check so that LoadDefaltLayer still receives the layer in
				// Default mode.
				_selectedFeatureLayer = (_mapControl.Map.Map.Layers[Openlayer] as FeatureLayer);
				if (_applyPreference == LayerApplyPrefrence.Default)
				{
					return result;
				}
				string text = string.Empty;
				DataTable dataTable = null;
				dataTable = SQLDBManager.Instance.GetUserSettings(_mapControl.CurrentUser.Id, Openlayer);
				if (dataTable != null && dataTable.Rows.Count > 0)
				{
					// The XML is read from the first column of the first returned row.
					text = dataTable.Rows[0][0].ToString();
				}
				if (string.IsNullOrEmpty(text))
				{
					result = false;
					return result;
				}
				// Every occurrence of the text &#x1 is removed before the XML is parsed.
				text = text.Replace("&#x1", "");
				savedMapLayer = null;
				using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(text)))
				{
					XmlSerializer xmlSerializer = new XmlSerializer(typeof(SavedMapLayer));
					savedMapLayer = (SavedMapLayer)xmlSerializer.Deserialize(stream);
					stream.Flush();
					stream.Close();
				}
				if (savedMapLayer != null)
				{
					result = true;
					FeatureOverrideStyleModifier featureOverrideStyleModifier = null;
					// Values are applied only in LayerPrefrence mode. In any other mode the result
					// is still true but the editor is left unchanged.
					if (_applyPreference == LayerApplyPrefrence.LayerPrefrence && _layerVisibilityControl != null)
					{
						_layerVisibilityControl.VisibilityChecked = savedMapLayer.Enabled;
						_layerVisibilityControl.VisibleRangeChecked = savedMapLayer.VisibleRangeEnabled;
						// Finds the type combo nested in visibleRangeControl1. A Rod unit selects
						// index 1 and uses the live map's zoom unit; any other unit selects index
						// 0.
						Control[] array = _layerVisibilityControl.Controls.Find("visibleRangeControl1", searchAllChildren: true);
						Control[] array2 = null;
						if (array.Length != 0)
						{
							array2 = array[0].Controls.Find("comboBoxType", searchAllChildren: true);
						}
						_layerVisibilityControl.VisibleRange = savedMapLayer.VisibleRange;
						if (savedMapLayer.VisibleRange.Unit == DistanceUnit.Rod)
						{
							if (array2.Length != 0)
							{
								(array2[0] as ComboBox).SelectedIndex = 1;
							}
							DistanceUnit unit = _mapControl.Map.Map.Zoom.Unit;
							_layerVisibilityControl.ZoomDistanceUnit = unit;
						}
						else if (array2.Length != 0)
						{
							(array2[0] as ComboBox).SelectedIndex = 0;
						}
						// A stored style override is applied when the row carries one.
						if (savedMapLayer.StyleOverride != null)
						{
							featureOverrideStyleModifier = (FeatureOverrideStyleModifier)savedMapLayer.StyleOverride.GetFeatureOverrideStyleModifier();
							_layerVisibilityControl.LayerStyle = featureOverrideStyleModifier.Style;
						}
						if (_labelOptionControls.Length != 0)
						{
							if (savedMapLayer.LabelSource != null)
							{
								// A new LabelSource on the layer's table is filled from the saved
								// one through the ref call before the editor receives it.
								labelSource = new LabelSource(_selectedFeatureLayer.Table);
								savedMapLayer.LabelSource.SetLabelSource(ref labelSource);
								_layerVisibilityControl.LabelSource = labelSource;
								if (savedMapLayer.LabelSource.Enabled)
								{
									(_labelOptionControls[0] as ComboBox).SelectedIndex = 1;
								}
								else
								{
									(_labelOptionControls[0] as ComboBox).SelectedIndex = 0;
								}
							}
							else
							{
								(_labelOptionControls[0] as ComboBox).SelectedIndex = 0;
							}
						}
					}
				}
			}
			catch (Exception exception)
			{
				ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
				// Rethrown after logging so that OpenDefaultPreferance's catch handles it, and the
				// fallback to defaults is skipped.
				throw;
			}
			return result;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				// components owns imageList1, which was created with this container.
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the designer layout. Image 10 serves as the selected, checked, unchecked and
		/// indeterminate icon and 13 as the default node icon. The progress text starts with
		/// Loading, which the Replace calls toggle.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LayerPreferences));
			this.btnDefault = new System.Windows.Forms.Button();
			this.btnSave = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.panelDisplay = new System.Windows.Forms.Panel();
			this.progressBar = new LANVARIO.Map.View.ProgressBar();
			this.listBoxLayer = new LANVARIO.Map.Controls.TriStateTreeView();
			base.SuspendLayout();
			this.btnDefault.Location = new System.Drawing.Point(12, 368);
			this.btnDefault.Name = "btnDefault";
			this.btnDefault.Size = new System.Drawing.Size(75, 23);
			this.btnDefault.TabIndex = 1;
			this.btnDefault.Text = "Default";
			this.btnDefault.UseVisualStyleBackColor = true;
			this.btnDefault.Click += new System.EventHandler(btnDefault_Click);
			this.btnSave.Location = new System.Drawing.Point(476, 368);
			this.btnSave.Name = "btnSave";
			this.btnSave.Size = new System.Drawing.Size(75, 23);
			this.btnSave.TabIndex = 2;
			this.btnSave.Text = "Save";
			this.btnSave.UseVisualStyleBackColor = true;
			this.btnSave.Click += new System.EventHandler(btnSave_Click);
			this.btnOK.Location = new System.Drawing.Point(552, 368);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(75, 23);
			this.btnOK.TabIndex = 3;
			this.btnOK.Text = "OK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(btnOK_Click);
			this.btnCancel.Location = new System.Drawing.Point(628, 368);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 23);
			this.btnCancel.TabIndex = 4;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(btnCancel_Click);
			this.imageList1.ImageStream = (System.Windows.Forms.ImageListStreamer)resources.GetObject("imageList1.ImageStream");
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
			this.imageList1.Images.SetKeyName(10, "file_document_paper_red_g38055.png");
			this.imageList1.Images.SetKeyName(11, "file_16x16.gif");
			this.imageList1.Images.SetKeyName(12, "document.png");
			this.imageList1.Images.SetKeyName(13, "uncheck2.png");
			this.panelDisplay.AutoScroll = true;
			this.panelDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.panelDisplay.Location = new System.Drawing.Point(196, 6);
            this.panelDisplay.Name = "panelDisplay";
			this.panelDisplay.Size = new System.Drawing.Size(518, 355);
			this.panelDisplay.TabIndex = 4;
			this.progressBar.BackColor = System.Drawing.SystemColors.Control;
			this.progressBar.Location = new System.Drawing.Point(200, 368);
			this.progressBar.Margin = new System.Windows.Forms.Padding(4);
			this.progressBar.Name = "progressBar";
			this.progressBar.ProgressBarText = "Loading  Layer Preferences. Please wait...";
			this.progressBar.Size = new System.Drawing.Size(266, 38);
			this.progressBar.TabIndex = 64;
			this.progressBar.Visible = false;
			this.listBoxLayer.CheckedImageIndex = 10;
			this.listBoxLayer.ImageIndex = 13;
			this.listBoxLayer.ImageList = this.imageList1;
			this.listBoxLayer.IndeterminateImageIndex = 10;
			this.listBoxLayer.Location = new System.Drawing.Point(7, 6);
			this.listBoxLayer.Name = "listBoxLayer";
			this.listBoxLayer.SelectedImageIndex = 10;
			this.listBoxLayer.Size = new System.Drawing.Size(183, 355);
			this.listBoxLayer.TabIndex = 0;
			this.listBoxLayer.UncheckedImageIndex = 10;
            this.listBoxLayer.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(listBoxLayer_NodeMouseClick);
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			base.ClientSize = new System.Drawing.Size(717, 416);
			base.Controls.Add(this.progressBar);
			base.Controls.Add(this.listBoxLayer);
			base.Controls.Add(this.panelDisplay);
            base.Controls.Add(this.btnCancel);
			base.Controls.Add(this.btnOK);
			base.Controls.Add(this.btnSave);
			base.Controls.Add(this.btnDefault);
			base.MaximizeBox = false;
			base.MinimizeBox = false;
			base.Name = "LayerPreferences";
			base.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Layer Preferences";
            base.Load += new System.EventHandler(LayerPreferences_Load);
			base.ResumeLayout(false);
		}
    }
}

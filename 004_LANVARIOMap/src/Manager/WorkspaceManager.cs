/*
 * Opens, saves and lists maps whose settings live in a database reached through SQLDBManager, and
 * also loads and saves MapInfo workspace files. Work runs against either a MapControl or a bare
 * MapInfo Map; nearly every method takes MapControl.Map.Map first and falls back to MapInfoMap.
 * Opening reads a settings string and sends it to one of two loaders: legacy text parsed by
 * LegacySavedMapManager, or XML-serialized SavedMapInfo plus per-layer rows. Both loaders clear
 * the map, rebuild the cosmetic, outline and selected-area layers, add data layers from .tab files
 * under the map data path, restore the view kept in _savedMapView, and replay stored features.
 * Many public methods log their own name and pass exceptions through the Enterprise Library
 * "ExceptionPolicy" before rethrowing.
 */
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Xml.Serialization;

namespace LANVARIO.Map.Manager
{
	/// <summary>
	/// Built around one of two targets: a MapControl (first constructor) or a bare Map plus data
	/// path (second constructor). When MapControl is set it wins over MapInfoMap in every branch
	/// below, and control-only extras (legend, clip region, result envelope) are skipped for a bare
	/// Map.
	/// </summary>
	public class WorkspaceManager : IDisposable
	{


		/// <summary>
		/// View to restore once a saved map's layers are in place. CenterX takes the saved
		/// longitude and CenterY the latitude; Zoom is read back in the map's current zoom unit by
		/// SetMapView.
		/// </summary>
		public struct SavedMapView
		{
			public double Zoom;
			public double CenterX;
			public double CenterY;
		};

		/// <summary>
		/// Set by Dispose(bool) before it does anything else, so a nested Dispose call returns at
		/// once.
		/// </summary>
		private bool disposed;
		/// <summary>
		/// Created in both constructors and not reassigned, so it is non-null after construction;
		/// its MapInfoSettings is filled by ParseMapSettings and can be set back to null by
		/// LoadNewSavedMapManualLabels.
		/// </summary>
		private LegacySavedMapManager _legacyManager;
		/// <summary>
		/// Written by both loaders and read later by LoadLegacyMapView, LoadNewSavedMapInfo and
		/// SetSavedMapView, so it carries the last loaded view between calls.
		/// </summary>
		private WorkspaceManager.SavedMapView _savedMapView;

		public LegacySavedMapManager LegacyManager
		{
			get { return _legacyManager; }
		}

		/// <summary>
		/// When non-null, this control's inner map and its own MapDataPath are used instead of
		/// MapInfoMap and the MapDataPath property.
		/// </summary>
		public MapControl MapControl { get; set; }

		/// <summary>
		/// Consulted only when MapControl is null.
		/// </summary>
		public MapInfo.Mapping.Map MapInfoMap { get; set; }


		/// <summary>
		/// Read only when MapControl is null; with a control, MapControl.MapDataPath is used
		/// instead.
		/// </summary>
		private string _mapDataPath = string.Empty;
		public string MapDataPath
		{
			get { return _mapDataPath; }
			set { _mapDataPath = value; }
		}

		/// <summary>
		/// MapInfoMap stays null and MapDataPath stays empty, so every method works through the
		/// control.
		/// </summary>
		public WorkspaceManager(MapControl map)
		{
			this.MapControl = map;
			_legacyManager = new LegacySavedMapManager();
		}

		/// <summary>
		/// Headless form: methods work on this Map directly and skip every control-only step such
		/// as legend and clip region handling.
		/// </summary>
		public WorkspaceManager(MapInfo.Mapping.Map map, string mapDataPath)
		{
			Logger.Write("Initiating... WorkspaceManager");
			this.MapInfoMap = map;
			this.MapDataPath = mapDataPath;
			_legacyManager = new LegacySavedMapManager();
		}



		/// <summary>
		/// Returns false without touching the map when there is no map or any value lies outside
		/// its ConstantHelper range. Callers treat false as "fall back to ViewEntireMap".
		/// </summary>
		public bool SetMapView(double centerX, double centerY, double zoom)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));

			MapInfo.Mapping.Map map = null;
			if (MapControl != null)
			{
				map = MapControl.Map.Map;
			}
			else if (MapInfoMap != null)
			{
				map = MapInfoMap;
			}

			// All comparisons are strict, so a value equal to a bound is rejected; a zoom exactly
			// at MINMAPZOOM_MILES returns false.
			if (map != null && zoom > ConstantHelper.MINMAPZOOM_MILES && zoom < ConstantHelper.MAXMAPZOOM_MILES &&
				centerX > ConstantHelper.MINMAPCENTERX_DEGREES && centerX < ConstantHelper.MAXMAPCENTERX_DEGREES &&
				centerY > ConstantHelper.MINMAPCENTERY_DEGREES && centerY < ConstantHelper.MAXMAPCENTERY_DEGREES)
			{
				MapInfo.Geometry.DPoint center = new MapInfo.Geometry.DPoint(centerX, centerY);
				// The zoom number is wrapped in the map's current zoom unit, not a fixed unit, and
				// the center is read in the display coordinate system.
				MapInfo.Geometry.Distance distance = new MapInfo.Geometry.Distance(zoom, map.Zoom.Unit);
				map.SetView(center, map.GetDisplayCoordSys(), distance);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Width of the combined bounds of all layers; returns 0 when there is neither a control
		/// nor a map.
		/// </summary>
		public double GetEntireMapWidth()
		{
			double mapWidth = 0;
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));
				if (MapControl != null)
				{
					MapInfo.Geometry.DRect rect = MapControl.Map.Map.Layers.Bounds;
					mapWidth = MapControl.Map.Map.Layers.Bounds.Width();

				}
				else if (MapInfoMap != null)
				{
					MapInfo.Geometry.DRect rect = MapInfoMap.Layers.Bounds;
					mapWidth = MapInfoMap.Layers.Bounds.Width();
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			return mapWidth;
		}

		/// <summary>
		/// Fits the view to visible layers only, since the enumerator is filtered with
		/// FilterVisibleLayers(true).
		/// </summary>
		public void ViewEntireMap()
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				if (MapControl != null)
				{
					// With a control, an empty layer collection leaves the view unchanged.
					if (MapControl.Map.Map.Layers.Count > 0)
					{
						MapInfo.Mapping.MapLayerEnumerator _layers = MapControl.Map.Map.Layers.GetMapLayerEnumerator(MapInfo.Mapping.MapLayerFilterFactory.FilterVisibleLayers(true));
						MapControl.Map.Map.SetView(_layers);

						// Records the bounds after the view change in the display coordinate
						// system, for other code that reads
						// MapState.currentResultSetFeatureCollection.
						MapState.currentResultSetFeatureCollection = new MapInfo.Geometry.Envelope(MapControl.Map.Map.GetDisplayCoordSys(), MapControl.Map.Map.Bounds);
					}
				}
				else if (MapInfoMap != null)
				{
					if (MapInfoMap.Layers.Count >= 0)
					{
						MapInfo.Mapping.MapLayerEnumerator _layers = MapInfoMap.Layers.GetMapLayerEnumerator(MapInfo.Mapping.MapLayerFilterFactory.FilterVisibleLayers(true));
						MapInfoMap.SetView(_layers);
					}
				}
			}
			catch (InvalidOperationException)
			{
				//Ignore for this execptin since when map does not have any features in
				//it throws this exception as "No Features Found"
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
		}

		/// <summary>
		/// Looks the layer up by the given string; when it is not found the method returns quietly
		/// and keeps the current view.
		/// </summary>
		public void ViewEntireLayer(string layer)
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				if (MapControl != null)
				{
					// The lookup result is cast to FeatureLayer, so the name is expected to refer
					// to a feature layer.
					MapInfo.Mapping.FeatureLayer mapFeatureLayer = (MapInfo.Mapping.FeatureLayer)MapControl.Map.Map.Layers[layer];
					if (mapFeatureLayer == null) return;

					MapControl.Map.Map.SetView(mapFeatureLayer);
					MapState.currentResultSetFeatureCollection = new MapInfo.Geometry.Envelope(MapControl.Map.Map.GetDisplayCoordSys(), MapControl.Map.Map.Bounds);
				}
				else if (MapInfoMap != null)
				{
					MapInfo.Mapping.FeatureLayer mapFeatureLayer = (MapInfo.Mapping.FeatureLayer)MapInfoMap.Layers[layer];
					if (mapFeatureLayer == null) return;

					MapInfoMap.SetView(mapFeatureLayer);
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
		}

		/// <summary>
		/// Used by both saved-map loaders and by the workspace loaders as their first step, before
		/// any layers are rebuilt.
		/// </summary>
		public void ClearMap()
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));
				if (MapControl != null)
				{
					MapControl.Map.Map.Clear();
				}
				else if (MapInfoMap != null)
				{
					MapInfoMap.Clear();
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
		}
		/// <summary>
		/// Clears every named connection in the session catalog and then registers the data path
		/// under the name "MapDataPath". Tables opened through that connection then resolve against
		/// the data path.
		/// </summary>
		public void CreateMapDataPathNamedConnection()
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));
				// The clearing comes first, so an empty data path leaves the catalog with no named
				// connections at all.
				MapInfo.Engine.Session.Current.Catalog.NamedConnections.Clear();
				string mapDataPath = this.MapDataPath;
				if (MapControl != null)
				{
					mapDataPath = MapControl.MapDataPath;
				}
				// Uses the control's data path when a control exists, otherwise the MapDataPath
				// property.
				if (!string.IsNullOrEmpty(mapDataPath))
				{
					MapInfo.Data.NamedConnectionInfo info = new MapInfo.Data.NamedConnectionInfo("file", MapInfo.Data.ConnectionMethod.FilePath, mapDataPath);
					MapInfo.Engine.Session.Current.Catalog.NamedConnections.Add("MapDataPath", info);
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
		}

		/// <summary>
		/// Returns the database list for the folder and user as is; failures are logged and
		/// rethrown.
		/// </summary>
		public List<SavedMaps> GetSavedMapList(int parentID, int userID)
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				return SQLDBManager.Instance.GetSavedMapListFromDB(parentID, userID);
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
		}

		/// <summary>
		/// Returns false when no settings row exists or when the control cannot restore basic
		/// properties. The legacy path returns the loader's own result. The new path returns true
		/// once LoadNewSavedMapInfo returns, even if that loader stopped early.
		/// </summary>
		public bool OpenSavedMap(int savedID, bool useAsTemplate)
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				//Load settings from database.
				string settings = SQLDBManager.Instance.GetSavedMapSettingsFromDB(savedID);
				// Checked before CleanupBeforeLoadingSavedMap, so a missing or empty record leaves
				// the current map untouched.
				if (string.IsNullOrEmpty(settings))
				{
					return false;
				}

				if (MapControl != null)
				{
					MapControl.CleanupBeforeLoadingSavedMap(useAsTemplate);
				}

				//Check whether the settings is new or old type. 
				if (_legacyManager.IsLegacyMapSettings(settings))
				{
					//Open Legacy Map (I/LZ and other custom maps)
					_legacyManager.ParseMapSettings(settings);
					// ParseMapSettings has just filled _legacyManager.MapInfoSettings, which the
					// loader and the GetLegacy* getters read from here on.
					if (MapControl != null)
					{
						//Loads basic information( center, zoom level, adornments) from legacy settings.
						if (!MapControl.RestoreMapProperties(_legacyManager.MapInfoSettings))
						{
							return false;
						}
					}
					return LoadLegacySettingsIntoMap(useAsTemplate);
				}
				else
				{
					// New-format maps restore center, zoom and adornments from the saved ID, then
					// the control's current file nodes, before the layers are loaded.
					if (MapControl != null)
					{
						//Loads basic information( center, zoom level, adornments) from new settings.
						if (!MapControl.RestoreMapProperties(savedID))
						{
							return false;
						}
						MapControl.RestoreNewCurrentFileNodes(savedID);
					}
					//Open New Map
					LoadNewSavedMapInfo(savedID, settings, useAsTemplate);
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			// Reached only on the new-format path.
			return true;
		}

		/// <summary>
		/// Runs the same legacy check as OpenSavedMap without loading anything; a missing or empty
		/// record counts as not legacy.
		/// </summary>
		public bool IsLegacySavedMap(int savedID)
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));
				//Load settings from database.
				string settings = SQLDBManager.Instance.GetSavedMapSettingsFromDB(savedID);
				if (string.IsNullOrEmpty(settings))
				{
					return false;
				}
				//Check whether the settings is new or old type.
				return _legacyManager.IsLegacyMapSettings(settings);
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
		}


		/// <summary>
		/// Walks a folder path, resolving each name as a folder under the previous ID, starting
		/// from 0. Example: "Maps\Region\North" skips "Maps", looks up "Region" under 0 (say 12),
		/// then "North" under 12 (say 30), and returns 30. An empty path or a lone separator
		/// returns 0.
		/// </summary>
		public int GetSavedMapVirtualFolderID(string path)
		{
			int parentID = 0;
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				// The path is split on Path.DirectorySeparatorChar, so callers must build it with
				// that character.
				if (!string.IsNullOrEmpty(path) && String.Compare(path, Path.DirectorySeparatorChar.ToString(), true) != 0)
				{
					string[] folders = path.Split(Path.DirectorySeparatorChar);
					bool isFirstName = true;
					foreach (string item in folders)
					{
						if (isFirstName == true)
						{
							// Only the first segment may be skipped, and only when it is empty or
							// "Maps" in any case. In "\Maps\X" the empty segment is skipped, so
							// "Maps" itself is then looked up as a folder.
							if (string.IsNullOrEmpty(item) || String.Compare(item, "Maps", true) == 0)
							{
								parentID = 0;
								isFirstName = false;
								continue;
							}
						}

						parentID = SQLDBManager.Instance.GetSavedMapIDFromDB(parentID, item, SavedMapType.Folder);
						// Any name not found under its parent ends the walk with -1.
						if (parentID < 0)
						{
							return -1;
						}

						isFirstName = false;
					}
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			return parentID;
		}

		/// <summary>
		/// Returns the new record ID from SaveNewSavedMapInfo, or -1 when there is no map to save.
		/// </summary>
		public int SaveSavedMap(int parentID, string mapName, string mapID, int userID, SavedMapType mapType)
		{
			int savedID = -1;
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));
				savedID = SaveNewSavedMapInfo(parentID, mapName, mapID, userID, mapType);
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			return savedID;
		}


		/// <summary>
		/// Inserts a record with an empty settings string, so OpenSavedMap returns false for it
		/// until real settings are stored.
		/// </summary>
		public int SaveFakeMap(int parentID, string mapName, string mapID, int userID, SavedMapType mapType)
		{
			int savedID = -1;
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));
				//Temporarily storing the map setting into DB
				string settings = string.Empty;
				savedID = SQLDBManager.Instance.InsertSavedMapSettingsIntoDB(parentID, mapName, settings, mapID, userID, mapType);

				// Only a record named exactly "CurrentPrintLayout" (case-sensitive) is flagged
				// through SetMapAsTempMap.
				if(mapName== "CurrentPrintLayout")
				{ 
					SQLDBManager.Instance.SetMapAsTempMap(savedID,1);
				}

			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			return savedID;
		}

		/// <summary>
		/// Returns the database layer's result directly.
		/// </summary>
		public bool DeleteSavedMap(int savedID)
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				return SQLDBManager.Instance.DeleteSavedMapSettingsFromDB(savedID);
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
		}

		/// <summary>
		/// Reads the settings left by the last legacy OpenSavedMap; returns Tract when none are
		/// loaded, which includes after LoadNewSavedMapManualLabels has reset them.
		/// </summary>
		public AreaType GetLegacyAreaType()
		{
			//First check map create type from general info.
			AreaType mapCreateType = AreaType.Tract;
			if (_legacyManager != null && _legacyManager.MapInfoSettings != null)
			{
				mapCreateType = _legacyManager.MapInfoSettings.GetAreaType();
			}

			return mapCreateType;
		}

		/// <summary>
		/// Same source as GetLegacyAreaType but returns the raw legacy value, defaulting to
		/// Product.
		/// </summary>
		public LegacyAreaType GetLegacyOldAreaType()
		{
			//First check map create type from general info.
			LegacyAreaType mapCreateType = LegacyAreaType.Product;
			if (_legacyManager != null && _legacyManager.MapInfoSettings != null)
			{
				mapCreateType = _legacyManager.MapInfoSettings.AreaType;
			}

			return mapCreateType;
		}


		/// <summary>
		/// Returns a new empty list when no legacy settings are loaded.
		/// </summary>
		public List<UserDefinedSettings> GetLegacyAssessmentAreaList()
		{
			List<UserDefinedSettings> userDefinedList = new List<UserDefinedSettings>();
			if (_legacyManager != null && _legacyManager.MapInfoSettings != null)
			{
				userDefinedList = _legacyManager.MapInfoSettings.GetAssessmentAreaList();
			}

			return userDefinedList;
		}

		public List<CustomArea> GetLegacyCustomAreaList()
		{
			List<CustomArea> customAreaList = new List<CustomArea>();
			if (_legacyManager != null && _legacyManager.MapInfoSettings != null)
			{
				customAreaList = _legacyManager.MapInfoSettings.GetCustomAreaList();
			}

			return customAreaList;
		}

		/// <summary>
		/// Returns the first theme whose type matches, in stored order, or null when nothing
		/// matches or no themes were parsed.
		/// </summary>
		public LegacyTheme GetLegacyTheme(LegacyThemeType themeType)
		{
			if (_legacyManager != null && _legacyManager.MapInfoSettings != null &&
				_legacyManager.MapInfoSettings.ThemeInfoSettings != null &&
				_legacyManager.MapInfoSettings.ThemeInfoSettings.Themes != null &&
				_legacyManager.MapInfoSettings.ThemeInfoSettings.Themes.Count > 0)
			{
				foreach (LegacyTheme item in _legacyManager.MapInfoSettings.ThemeInfoSettings.Themes)
				{
					if (item.ThemeType == themeType)
					{
						return item;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// False when no legacy settings are loaded.
		/// </summary>
		public bool LegacyPrintLayoutExists()
		{
			if (_legacyManager != null && _legacyManager.MapInfoSettings != null)
			{
				return _legacyManager.MapInfoSettings.PrintLayoutExist;
			}
			return false;
		}
		public LegacyLayoutInfo GetLegacyLayoutInfo()
		{
			if (_legacyManager != null && _legacyManager.MapInfoSettings != null &&
				_legacyManager.MapInfoSettings.LayoutInfoSettings != null)
			{
				return _legacyManager.MapInfoSettings.LayoutInfoSettings;
			}
			return null;
		}

		public LegacyCustLabel GetLegacyCustLabel()
		{
			if (_legacyManager != null && _legacyManager.MapInfoSettings != null &&
				_legacyManager.MapInfoSettings.CustLabelSettings != null)
			{
				return _legacyManager.MapInfoSettings.CustLabelSettings;
			}
			return null;
		}

		#region Legacy Map


		/// <summary>
		/// Loads the legacy settings into map.
		/// </summary>
		private bool LoadLegacySettingsIntoMap(bool useAsTemplate)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));

			// Needs ParseMapSettings to have run first. Order: pick the map, fix the view to
			// restore, clear the map, check the data path, rebuild the special layers, apply the
			// outline, legend bar, layers, view, cosmetic features, manual labels and clip region,
			// then redo the legend.
			if (_legacyManager.MapInfoSettings == null)
			{
				return false;
			}

			try
			{

				MapInfo.Mapping.Map map = null;
				if (MapControl != null)
				{
					map = MapControl.Map.Map;
					// Map-view-changed events stay off while the map is rebuilt; they are turned
					// back on at the end and again in finally.
					MapControl.MapViewChangedEventDisabled = true;
				}
				else if (MapInfoMap != null)
				{
					map = MapInfoMap;
				}
				if (map == null)
				{
					return false;
				}

				// The current view is the default, so a template load keeps the user's current
				// position and zoom and takes only the content.
				_savedMapView.Zoom = map.Zoom.Value;
				_savedMapView.CenterX = map.Center.x;
				_savedMapView.CenterY = map.Center.y;

				if (!useAsTemplate)
				{
					if (_legacyManager != null && _legacyManager.MapInfoSettings != null)
					{
						// A normal open replaces that with the stored view: CenterLon becomes X
						// and CenterLat becomes Y.
						_savedMapView.Zoom = _legacyManager.MapInfoSettings.Zoom;
						_savedMapView.CenterX = _legacyManager.MapInfoSettings.CenterLon;
						_savedMapView.CenterY = _legacyManager.MapInfoSettings.CenterLat;
					}
				}
				//Clear Map
				ClearMap();

				string mapDataPath = MapDataPath;
				if (MapControl != null)
				{
					mapDataPath = MapControl.MapDataPath;
				}
				// The map is already cleared at this point, so a false return here leaves it
				// without layers.
				if (string.IsNullOrEmpty(mapDataPath) || !Directory.Exists(mapDataPath))
				{
					return false;
				}
				ShapeManager sm = null;

				#region Removing Existing Cosmetic, Outline Layer
				if (MapControl != null)
				{
					// Each special layer is cleared and recreated empty before anything is loaded
					// into it; without a control, sm stays null and this step is skipped.
					sm = new ShapeManager(MapControl);
					sm.ClearCosmeticLayer();
					sm.CreateCosmeticLayer();

					sm.ClearOutlineLayer();
					sm.CreateOutlineLayer();

					sm.ClearDisplaySelectedLayer();
					sm.CreateDisplaySelectedLayer();
				}
				#endregion
				//3. Outline if User selects anything from listing.
				//Outline Selection only happens with ListManager
				if (string.IsNullOrEmpty(_legacyManager.MapInfoSettings.OutLineDosName))
				{
					// No outline file name in the settings means the fresh outline layer is
					// cleared again.
					if (sm != null)
					{
						sm.ClearOutlineLayer();
					}
				}
				else if (MapControl != null)
				{
					this.MapControl.LoadLegacyOutline(_legacyManager.MapInfoSettings.OutLineDosName);
				}

				//Create New Map
				//1. Map Settings - This executes the map control events with false
				//parameter to avoid multiple redraws. We then set this control with
				//original settings during the final map redraw.
				LoadLegacyMapSettings_First(map, mapDataPath);

				//2. Load Themes, Special Layers
				LoadLegacyLayersIntoMap(map, mapDataPath);

				//View Settings
				LoadLegacyMapView();

				//4. User Defined Features
				LoadLegacyLayerFeatures(map, _legacyManager.MapInfoSettings.CosmeticInfoSettings, "User Defined Features");

				//5. Manual Labels
				LoadLegacyManualLabels(map);

				//6. Clip Region
				if (MapControl != null && !string.IsNullOrEmpty(_legacyManager.MapInfoSettings.ClipDosName))
				{
					this.MapControl.SetLegacyClipRegion(_legacyManager.MapInfoSettings.ClipDosName);
				}

				// Legend handling and the result envelope apply only to a control.
				if (MapControl != null)
				{
					MapControl.MapViewChangedEventDisabled = false;
					MapControl.isLegendOnMap = true;
					MapControl.ShowLegendOnMapChanged(false);
					MapControl.LoadLegend();
					MapControl.ShowLegendOnMap();
					//State the boundary the LZ Map when opening
					MapState.currentResultSetFeatureCollection = new MapInfo.Geometry.Envelope(MapControl.Map.Map.GetDisplayCoordSys(), MapControl.Map.Map.Bounds);
				}

			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			finally
			{
				if (MapControl != null)
				{
					// Runs on success, early return and exception alike, so events are not left
					// disabled.
					MapControl.MapViewChangedEventDisabled = false;
				}
			}
			return true;
		}

		/// <summary>
		/// Writes each layer's index, alias, name and visibility to the console in layer order.
		/// </summary>
		public void DebugMapLayers(MapInfo.Mapping.Map map)
		{
			int index = 0;
			Console.WriteLine(">>>>> Layers in the Map <<<<<<");
			foreach (MapInfo.Mapping.IMapLayer layer in map.Layers)
			{
				Console.WriteLine(index++ + ": Alias: " + layer.Alias + ", Name: " + layer.Name + ", IsVisible: " +
					layer.IsVisible);
				if (layer is MapInfo.Mapping.FeatureLayer)
				{
					MapInfo.Mapping.FeatureLayer ftrLayer = layer as MapInfo.Mapping.FeatureLayer;
					if (ftrLayer.Modifiers != null && ftrLayer.Modifiers.Count > 0)
					{
						foreach (MapInfo.Mapping.FeatureStyleModifier item in ftrLayer.Modifiers)
						{
						}
					}
				}
			}
		}

		/// <summary>
		/// Applies only with a control: legend bar visibility (the inverse of HideSideLegend), its
		/// width, and the stored parent window size.
		/// </summary>
		private void LoadLegacyMapSettings_First(MapInfo.Mapping.Map map, string mapDataPath)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			LegacyMapInfo settings = _legacyManager.MapInfoSettings;
			if (MapControl == null)
			{
				return;
			}
			//Sidebar Legend
			this.MapControl.IsLegendVisible = !settings.HideSideLegend;
			this.MapControl.ShowLegendBar();
			this.MapControl.SetLegendBarWidth(settings.SideLegendWidth);

			this.MapControl.SetParentWidthAndHeight(settings.ParentWindowWidth, settings.ParentWindowHeight);
		}

		/// <summary>
		/// Places stored manual labels on the "Labels" label layer. For each stored layer that is
		/// named, has labels and exists in the map, it reuses the label source for that layer's
		/// table or creates one. Matched labels are then collected into a single
		/// SelectionLabelModifier appended to that source. It is also reached through
		/// LoadNewSavedMapManualLabels, which installs settings only for this call.
		/// </summary>
		private void LoadLegacyManualLabels(MapInfo.Mapping.Map map)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			//Manual Labels
			if (_legacyManager.MapInfoSettings.ManualLabelValueSettings == null ||
				_legacyManager.MapInfoSettings.ManualLabelValueSettings.Layers == null ||
				_legacyManager.MapInfoSettings.ManualLabelValueSettings.Layers.Count == 0)
			{
				return;
			}
			// The same "Labels" lookup with true is used by every loader and saver here; without a
			// label layer nothing is placed.
			LayerManager _layerManager = new LayerManager(map);
			MapInfo.Mapping.LabelLayer labelLayer = _layerManager.GetLabelLayer("Labels", true);
			if (labelLayer == null)
			{
				return;
			}
			MapInfo.Mapping.LabelSource labelSource = null;
			MapInfo.Mapping.FeatureLayer layer = null;
			foreach (LegacyManualLabelLayer item in _legacyManager.MapInfoSettings.ManualLabelValueSettings.Layers)
			{
				if (!string.IsNullOrEmpty(item.LayerName)
					&& item.Labels != null && item.Labels.Count > 0)
				{
					// Stored layers absent from the map are skipped.
					layer = (MapInfo.Mapping.FeatureLayer)map.Layers[item.LayerName];
					if (layer == null) continue;

					labelSource = _layerManager.GetLabelSource(labelLayer, layer.Table);
					if (labelSource == null)
					{
						labelSource = _layerManager.CreateLabelSource(labelLayer, layer.Table, item.LayerName + "Labels");
						//We don't want to show labels just because there is manual labels for the layer. This label source
						//should be shown only when selected from linkLblManualLabels.
						labelSource.DefaultLabelProperties.Visibility.Enabled = false;
					}
					if (labelSource != null)
					{
						labelSource.Enabled = true;

						// One modifier per layer; each matched label adds an entry keyed by its
						// feature's key.
						MapInfo.Mapping.SelectionLabelModifier modifier = new MapInfo.Mapping.SelectionLabelModifier();
						foreach (LegacyManualLabel label in item.Labels)
						{
							LoadLegacyManualLabel(map, label, labelSource, modifier);
						}

						labelSource.Modifiers.Append(modifier);
					}
				}
			}
		}

		/// <summary>
		/// Finds the feature a label belongs to and adds label properties for it to the modifier; a
		/// label with no feature key, or whose feature cannot be found, adds nothing.
		/// </summary>
		private void LoadLegacyManualLabel(MapInfo.Mapping.Map map, LegacyManualLabel label,
			MapInfo.Mapping.LabelSource labelSource, MapInfo.Mapping.SelectionLabelModifier modifier)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			// MI_Key is the first lookup; quotes in the key are doubled so the where clause stays
			// one literal.
			if (string.IsNullOrEmpty(label.FeatureKey))
			{
				return;
			}
			MapInfo.Data.SearchInfo searchInfo = MapInfo.Data.SearchInfoFactory.SearchWhere("MI_Key = '" +
				label.FeatureKey.Replace("'", "''") + "'");
			MapInfo.Data.Feature feature = MapInfo.Engine.Session.Current.Catalog.SearchForFeature(
				labelSource.Table, searchInfo);
			if (feature == null)
			{
				// Fallback matches on the source's caption expression. Example: caption expression
				// Name and stored caption O'Hare give the clause Name = 'O''Hare'.
				searchInfo = MapInfo.Data.SearchInfoFactory.SearchWhere(labelSource.DefaultLabelProperties.Caption + " = '" +
					(label.Caption ?? string.Empty).Replace("'", "''") + "'");
				feature = MapInfo.Engine.Session.Current.Catalog.SearchForFeature(
					labelSource.Table, searchInfo);
			}

			if (feature != null)
			{
				MapInfo.Geometry.Point pt = new MapInfo.Geometry.Point(map.GetDisplayCoordSys(),
					label.AnchorX, label.AnchorY);
				MapInfo.Mapping.LabelProperties prop = new MapInfo.Mapping.LabelProperties();
				prop.Attributes = MapInfo.Mapping.LabelAttribute.Selected |
					MapInfo.Mapping.LabelAttribute.Parallel |
					MapInfo.Mapping.LabelAttribute.TransparentFill |
					MapInfo.Mapping.LabelAttribute.ShowCallout |
					MapInfo.Mapping.LabelAttribute.LabelFeature |
					MapInfo.Mapping.LabelAttribute.LabelPriority |
					MapInfo.Mapping.LabelAttribute.HideOverlapping |
					MapInfo.Mapping.LabelAttribute.NoDuplicates;

				prop.Visibility.Enabled = true;
				// Quotes are doubled and the text is wrapped in single quotes, so the caption is a
				// string literal showing the stored text: Main St becomes 'Main St'.
				prop.Caption = "'" + label.Caption.Replace("'", "''") + "'";

				// Both priorities are the largest int, so no other label can carry a higher
				// priority value.
				prop.Priority.Major = Int32.MaxValue.ToString();
				prop.Priority.Minor = Int32.MaxValue.ToString();
				prop.Layout.Alignment = label.Position;
				prop.Layout.Offset = label.Offset;
				prop.Layout.Angle = label.Angle;
				prop.CalloutLine.Type = label.LineType;
				prop.ReferencePosition.Geometry = pt;
				// Anchored at the stored display coordinates with the stored alignment, offset,
				// angle and callout type.
				modifier.Properties.Add(feature.Key, prop);
			}
		}

		/// <summary>
		/// Adds and configures the map layers listed in the legacy settings. It returns early when
		/// there are none or when TotalLayers, the stored count rather than the list length, is
		/// zero or less.
		/// </summary>
		private void LoadLegacyLayersIntoMap(MapInfo.Mapping.Map map, string mapDataPath)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));

			if (_legacyManager.MapInfoSettings.LayerInfoSettings == null)
			{
				return;
			}
			int totalLayers = _legacyManager.MapInfoSettings.LayerInfoSettings.TotalLayers;
			int layersCount = _legacyManager.MapInfoSettings.LayerInfoSettings.Layers.Count;

			if (_legacyManager.MapInfoSettings.LayerInfoSettings.TotalLayers <= 0)
			{
				return;
			}

			LayerManager _layerManager = new LayerManager(map);
			MapInfo.Mapping.LabelLayer labelLayer = _layerManager.GetLabelLayer("Labels", true);
			MapInfo.Mapping.LabelSource labelSource = null;
			MapInfo.Mapping.FeatureLayer flyr = null;

			// Step 1. Turn on all the layers
			foreach (LegacyLayer layer in _legacyManager.MapInfoSettings.LayerInfoSettings.Layers)
			{
				// GetFeatureLayer inserts each new layer at index 0, so the last listed layer ends
				// up at index 0.
				flyr = GetFeatureLayer(map, mapDataPath, layer);
				if (flyr != null)
				{
					LoadLegacyLayerVisibility(flyr, layer);
					LoadLegacyLayerStyleOverride(flyr, layer);

					if (labelLayer != null)
					{
						// Only Normal layers get a label source, named after the table alias; it
						// is enabled with the layer's visibility and its default labels follow
						// AutoLabel.
						if (layer.Tag == LegacyTagType.Normal)
						{
							labelSource = _layerManager.CreateLabelSource(labelLayer, flyr.Table, flyr.Table.Alias);
							if (labelSource != null)
							{
								labelSource.Enabled = layer.Visible;
								labelSource.DefaultLabelProperties.Visibility.Enabled = layer.AutoLabel;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Applies the legacy entry that matches the branch layer name to the map's existing
		/// "Branches" layer: visibility, style override and label source. It dereferences
		/// _legacyManager.MapInfoSettings directly, so call it only while legacy settings are
		/// loaded.
		/// </summary>
		public void ApplyLegacyBranchLayerSettings()
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			MapInfo.Mapping.Map map = null;
			if (MapControl != null)
			{
				map = MapControl.Map.Map;
			}
			else if (MapInfoMap != null)
			{
				map = MapInfoMap;
			}
			if (map == null)
			{
				return;
			}
			if (_legacyManager.MapInfoSettings.LayerInfoSettings == null ||
				_legacyManager.MapInfoSettings.LayerInfoSettings.TotalLayers <= 0 ||
				_legacyManager.MapInfoSettings.BranchInfoSettings == null ||
				_legacyManager.MapInfoSettings.BranchInfoSettings.LayerInfo == null)
			{
				return;
			}

			// Returns the first entry whose name equals the branch layer name; when there is none,
			// nothing changes.
			LegacyLayer layer = _legacyManager.MapInfoSettings.LayerInfoSettings.Layers.Find(item => item.LayerName ==
				_legacyManager.MapInfoSettings.BranchInfoSettings.LayerInfo.LayerName.ToString());
			if (layer != null)
			{
				LayerManager _layerManager = new LayerManager(map);
				MapInfo.Mapping.LabelLayer labelLayer = _layerManager.GetLabelLayer("Labels", true);
				MapInfo.Mapping.LabelSource labelSource = null;
				// Works only on a layer already in the map under "Branches"; it adds no layer.
				MapInfo.Mapping.FeatureLayer flyr = (MapInfo.Mapping.FeatureLayer)map.Layers["Branches"];
				if (flyr != null)
				{
					LoadLegacyLayerVisibility(flyr, layer);
					LoadLegacyLayerStyleOverride(flyr, layer);

					if (labelLayer != null)
					{
						labelSource = _layerManager.CreateLabelSource(labelLayer, flyr.Table, flyr.Table.Alias);
						if (labelSource != null)
						{
							labelSource.Enabled = layer.Visible;
							labelSource.DefaultLabelProperties.Visibility.Enabled = layer.AutoLabel;
						}
					}
				}
			}
		}
		/// <summary>
		/// Returns the map layer for one legacy layer entry. "Outline" maps to the existing outline
		/// layer, "Branch" returns null here, and only Normal and CustCoord tags can produce a
		/// layer; any other tag returns null.
		/// </summary>
		private MapInfo.Mapping.FeatureLayer GetFeatureLayer(MapInfo.Mapping.Map map, string mapDataPath,
			LegacyLayer layer)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			MapInfo.Mapping.FeatureLayer flyr = null;
			if (string.Compare(layer.LayerName, "Outline", true) == 0)
			{
				flyr = (MapInfo.Mapping.FeatureLayer)map.Layers["Outline"];
			}
			else if (string.Compare(layer.LayerName, "Branch", true) == 0)
			{
				flyr = null;
			}
			else
			{
				MapInfo.Data.Table table = null;
				switch (layer.Tag)
				{
					//Normal Layer
					case LegacyTagType.Normal:
					case LegacyTagType.CustCoord:
						// Normal layers use MapName as table alias and file name.
						string tableAlias = layer.MapName;
						// Custom coordinate layers use "CustCoordLayer_" plus the name with its
						// trailing whitespace trimmed and RemoveSpecialCharacters applied.
						if (layer.Tag == LegacyTagType.CustCoord)
						{
							tableAlias = AddCustomCoordinateFile.RemoveSpecialCharacters(layer.LayerName.TrimEnd());
							tableAlias = "CustCoordLayer_" + tableAlias;
						}
						// A table already open in the catalog is reused without reopening the
						// file.
						table = MapInfo.Engine.Session.Current.Catalog.GetTable(tableAlias);
						if (table == null)
						{
							// A missing custom coordinate table is rebuilt through ThemeManager;
							// the layer it leaves in the map is returned as is, and no new layer
							// is made because table stays null.
							if (layer.Tag == LegacyTagType.CustCoord)
							{
								Console.WriteLine("Restore Custom Coordinate Layer: '" + layer.LayerName + "'");
								ThemeManager.Instance.RestoreCustomCoordinateFile(layer.LayerName, null, false);
								flyr = (MapInfo.Mapping.FeatureLayer)map.Layers[tableAlias];
							}
							else
							{
								// Example: data path MapData and alias streets give
								// MapData\streets.tab on Windows; a missing file leaves table null
								// and the method returns null.
								string tabFile = mapDataPath + Path.DirectorySeparatorChar + tableAlias + ".tab";
								if (File.Exists(tabFile))
								{
									table = MapInfo.Engine.Session.Current.Catalog.OpenTable(tabFile,
										tableAlias);
								}
							}
						}
						if (table != null)
						{
							// A new layer is created whenever a table is found, even if the table
							// was already open, and is inserted at index 0.
							flyr = new MapInfo.Mapping.FeatureLayer(table, layer.LayerName, tableAlias);
							if (flyr != null)
							{
								map.Layers.Insert(0, flyr);
							}
						}
						break;
				}
			}
			return flyr;
		}

		/// <summary>
		/// Copies a legacy layer's visibility, zoom range, selectability and editability onto a
		/// feature layer.
		/// </summary>
		private void LoadLegacyLayerVisibility(MapInfo.Mapping.FeatureLayer flyr, LegacyLayer layer)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			flyr.Enabled = layer.Visible;
			flyr.VisibleRangeEnabled = layer.ZoomLayer;

			// The range is set only when both ends lie within the ConstantHelper zoom bounds,
			// inclusive here unlike SetMapView, and min is not above max; otherwise the layer
			// keeps its current range. Example: ZoomMin 5 and ZoomMax 2 leave it unchanged.
			if (layer.ZoomMin >= ConstantHelper.MINMAPZOOM_MILES && layer.ZoomMin <= ConstantHelper.MAXMAPZOOM_MILES &&
				layer.ZoomMax >= ConstantHelper.MINMAPZOOM_MILES && layer.ZoomMax <= ConstantHelper.MAXMAPZOOM_MILES &&
				layer.ZoomMin <= layer.ZoomMax)
			{
				flyr.VisibleRange = new MapInfo.Mapping.VisibleRange(layer.ZoomMin, layer.ZoomMax,
					MapInfo.Geometry.DistanceUnit.Mile);
			}
			//Selectability
			MapInfo.Mapping.LayerHelper.SetSelectable(flyr, layer.Selectable);
			//Editability
			MapInfo.Mapping.LayerHelper.SetEditable(flyr, layer.Editable);
		}

		/// <summary>
		/// Add the style override modifier to the layer.
		/// </summary>
		/// <param name="flyr"></param> The feature layer
		/// <param name="layer"></param> The layer settings info
		private void LoadLegacyLayerStyleOverride(MapInfo.Mapping.FeatureLayer flyr, LegacyLayer layer)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			// Nothing is added unless the override flag is set and style settings exist.
			if (!layer.StyleOverride || layer.StyleSettings == null)
			{
				return;
			}

			LegacyStyle styleSettings = layer.StyleSettings;
			MapInfo.Styles.CompositeStyle style = null;
			// Only the sub-setting that matches the layer's feature type is used; a missing
			// sub-setting, a null style or another feature type adds no modifier.
			switch (layer.FeatureType)
			{
				case LegacyFeatureType.Symbol:
					if (styleSettings.SymbolSettings != null)
					{
						MapInfo.Styles.BasePointStyle pointStyle = styleSettings.SymbolSettings.GetSymbolStyle();
						if (pointStyle != null)
						{
							style = new MapInfo.Styles.CompositeStyle(pointStyle);
						}
					}
					break;
				case LegacyFeatureType.Line:
					if (styleSettings.LineSettings != null)
					{
						MapInfo.Styles.BaseLineStyle lineStyle = styleSettings.LineSettings.GetLineStyle();
						if (lineStyle != null)
						{
							style = new MapInfo.Styles.CompositeStyle(lineStyle);
						}
					}
					break;
				case LegacyFeatureType.Region:
					if (styleSettings.RegionSettings != null)
					{
						MapInfo.Styles.AreaStyle areaStyle = styleSettings.RegionSettings.GetAreaStyle();
						if (areaStyle != null)
						{
							style = new MapInfo.Styles.CompositeStyle(areaStyle);
						}
					}
					break;
				case LegacyFeatureType.Text:
					if (styleSettings.TextSettings != null)
					{
						MapInfo.Styles.TextStyle textStyle = styleSettings.TextSettings.GetTextStyle();
						if (textStyle != null)
						{
							style = new MapInfo.Styles.CompositeStyle(textStyle);
						}
					}
					break;
			}

			if (style != null)
			{
				// The modifier has no name and its visible range is off, so it is not limited to a
				// zoom range; each call appends another modifier.
				MapInfo.Mapping.FeatureStyleModifier modifier = new MapInfo.Mapping.FeatureOverrideStyleModifier(null, style);
				modifier.Enabled = true;
				modifier.VisibleRangeEnabled = false;
				flyr.Modifiers.Append(modifier);
			}
		}

		/// <summary>
		/// Loads cosmetic area features from legacy map settings and creates corresponding features and inserts 
		/// them into the given feature layer.
		/// </summary>
		/// <param name="map"></param>
		/// <param name="layerName"></param>
		/// <param name="features"></param>
		private void LoadLegacyLayerFeatures(MapInfo.Mapping.Map map, LegacyCosmeticInfo cosmeticInfo, string layerName)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			// Returns quietly when there is no info, when TotalFeatures (the stored count, not the
			// list length) is zero or less, or when the named layer is missing.
			if (cosmeticInfo == null)
			{
				return;
			}
			if (cosmeticInfo.TotalFeatures <= 0)
			{
				return;
			}
			// Features are inserted into this layer's table, which the loaders rebuilt empty
			// beforehand.
			MapInfo.Mapping.FeatureLayer flyr = (MapInfo.Mapping.FeatureLayer)map.Layers[layerName];
			if (flyr == null)
			{
				return;
			}

			//If we insert UserDefined feature while loading the legacy settings, will get attribute rows
			//from the feature. But here we will use the style override to make them as exact as
			//the original settings. 
			//Just hijacking the insert handler cosmetic layer and then insert the feature. 
			//Doing this will prevent the insert hanlder "to extend the text in frame" and any other 
			//unexpected issues.  
			ShapeManager sm = new ShapeManager(MapControl);
			// The handler is switched back on in finally, so a failure on one feature does not
			// leave it off.
			sm.SetCosmeticRowInsertHandler(false);
			try
			{
				foreach (LegacyCosmeticFeature item in cosmeticInfo.Features)
				{
					int totalPoints = item.TotalPoints;
					int pointsCount = item.Points.Count;
					switch (item.FeatureType)
					{
						case LegacyFeatureType.Symbol:
							CreateFeatureSymbol(map, flyr, item);
							break;
						case LegacyFeatureType.Line:
							CreateFeatureLine(map, flyr, item);
							break;
						case LegacyFeatureType.Region:
							CreateFeatureRegion(map, flyr, item);
							break;
						case LegacyFeatureType.Text:
							CreateFeatureText(map, flyr, item);
							break;
					}
				}
			}
			catch
			{
				throw;
			}
			finally
			{
				// Restores the handler that was turned off before the loop.
				sm.SetCosmeticRowInsertHandler(true);
			}
		}

		/// <summary>
		/// Inserts a point feature at the first stored point; any further points are ignored.
		/// </summary>
		private void CreateFeatureSymbol(MapInfo.Mapping.Map map, MapInfo.Mapping.FeatureLayer flyr,
			LegacyCosmeticFeature ftrSettings)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			if (ftrSettings.Points.Count == 0)
			{
				return;
			}
			int pointsCount = ftrSettings.Points.Count;
			MapInfo.Geometry.Point pt = new MapInfo.Geometry.Point(map.GetDisplayCoordSys(),
				ftrSettings.Points[0].X, ftrSettings.Points[0].Y);
			if (pt == null)
			{
				return;
			}

			// Default symbol when no override is stored: code 36 from the "Map Symbols" font, size
			// 8, black.
			MapInfo.Styles.Font pointFont = new MapInfo.Styles.Font("Map Symbols", 8);
			MapInfo.Styles.BasePointStyle pointStyle = new MapInfo.Styles.FontPointStyle(36, pointFont, 0,
				System.Drawing.Color.Black, 8);

			// With the override flag and symbol settings present, the stored symbol style replaces
			// the default.
			if (ftrSettings.StyleOverride && ftrSettings.StyleSettings != null &&
				ftrSettings.StyleSettings.SymbolSettings != null)
			{
				pointStyle = ftrSettings.StyleSettings.SymbolSettings.GetSymbolStyle();
			}

			MapInfo.Data.Feature cosmeticFeature = new MapInfo.Data.Feature(pt, pointStyle);
			if (cosmeticFeature == null)
			{
				return;
			}
			flyr.Table.InsertFeature(cosmeticFeature);
		}

		/// <summary>
		/// Needs at least two points; they become one LineString wrapped as Curve and then
		/// MultiCurve in the display coordinate system.
		/// </summary>
		private void CreateFeatureLine(MapInfo.Mapping.Map map, MapInfo.Mapping.FeatureLayer flyr,
			LegacyCosmeticFeature ftrSettings)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			if (ftrSettings.Points.Count < 2)
			{
				return;
			}
			MapInfo.Geometry.DPoint[] pts = new MapInfo.Geometry.DPoint[ftrSettings.Points.Count];

			for (int i = 0; i < ftrSettings.Points.Count; i++)
			{
				pts[i] = new MapInfo.Geometry.DPoint(ftrSettings.Points[i].X, ftrSettings.Points[i].Y);
			}
			MapInfo.Geometry.LineString lineString = new MapInfo.Geometry.LineString(map.GetDisplayCoordSys(), pts);
			if (lineString == null)
			{
				return;
			}

			MapInfo.Geometry.Curve curve = new MapInfo.Geometry.Curve(lineString.CoordSys, lineString);
			if (curve == null)
			{
				return;
			}
			MapInfo.Geometry.MultiCurve mCurve = new MapInfo.Geometry.MultiCurve(curve.CoordSys, curve);
			if (mCurve == null)
			{
				return;
			}

			// Default line when no override is stored: 1 pixel wide, pattern 2, black.
			MapInfo.Styles.BaseLineStyle lineStyle = new MapInfo.Styles.SimpleLineStyle(new MapInfo.Styles.LineWidth(1, MapInfo.Styles.LineWidthUnit.Pixel),
					2, System.Drawing.Color.Black);
			if (ftrSettings.StyleOverride && ftrSettings.StyleSettings != null &&
				ftrSettings.StyleSettings.LineSettings != null)
			{
				lineStyle = ftrSettings.StyleSettings.LineSettings.GetLineStyle();
			}
			MapInfo.Data.Feature cosmeticFeature = new MapInfo.Data.Feature(mCurve, lineStyle);
			if (cosmeticFeature == null)
			{
				return;
			}
			flyr.Table.InsertFeature(cosmeticFeature);
		}

		/// <summary>
		/// The geometry depends on how many points are stored. Two distinct points give an ellipse,
		/// more than two give one linear polygon, and fewer than two fall through to the stored
		/// polygons. With two or more points the polygons are ignored.
		/// </summary>
		private void CreateFeatureRegion(MapInfo.Mapping.Map map, MapInfo.Mapping.FeatureLayer flyr,
			LegacyCosmeticFeature ftrSettings)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			if (ftrSettings.Points.Count < 2)
			{
				if (ftrSettings.Polygons == null || ftrSettings.Polygons.Count == 0)
				{
					return;
				}
			}

			MapInfo.Geometry.FeatureGeometry region = null;
			if (ftrSettings.Points.Count == 2)
			{
				// Two identical points give no ellipse and the method returns. Example: (0,0) and
				// (4,2) give an ellipse inside the 4 by 2 rectangle they span.
				if (ftrSettings.Points[0].X != ftrSettings.Points[1].X ||
					ftrSettings.Points[0].Y != ftrSettings.Points[1].Y)
				{
					MapInfo.Geometry.DRect mbr = new MapInfo.Geometry.DRect(ftrSettings.Points[0].X,
						ftrSettings.Points[0].Y, ftrSettings.Points[1].X, ftrSettings.Points[1].Y);

					region = new MapInfo.Geometry.Ellipse(map.GetDisplayCoordSys(), mbr);
				}

				if (region == null)
				{
					return;
				}
			}
			else if (ftrSettings.Points.Count > 2)
			{
				MapInfo.Geometry.DPoint[] pts = new MapInfo.Geometry.DPoint[ftrSettings.Points.Count];

				for (int i = 0; i < ftrSettings.Points.Count; i++)
				{
					pts[i] = new MapInfo.Geometry.DPoint(ftrSettings.Points[i].X, ftrSettings.Points[i].Y);
				}
				region = new MapInfo.Geometry.MultiPolygon(map.GetDisplayCoordSys(), MapInfo.Geometry.CurveSegmentType.Linear, pts);
				if (region == null)
				{
					return;
				}
			}
			else if (ftrSettings.Polygons != null && ftrSettings.Polygons.Count > 0)
			{
				// Each polygon adds its exterior ring and then its interior rings to one shared
				// list; the region is rebuilt from that list after every polygon, so the last
				// build holds all rings.
				MapInfo.Geometry.CoordSys csys = map.GetDisplayCoordSys();
				List<MapInfo.Geometry.Ring> rings = new List<MapInfo.Geometry.Ring>();
				//Outer Ring
				foreach (LegacyFeaturePolygon polygon in ftrSettings.Polygons)
				{
					// A polygon without exterior points adds no rings at all, including its
					// interior rings.
					if (polygon.ExteriorPoints != null && polygon.ExteriorPoints.Count > 0)
					{
						MapInfo.Geometry.DPoint[] pts = new MapInfo.Geometry.DPoint[polygon.ExteriorPoints.Count];

						for (int i = 0; i < polygon.ExteriorPoints.Count; i++)
						{
							pts[i] = new MapInfo.Geometry.DPoint(polygon.ExteriorPoints[i].X,
								polygon.ExteriorPoints[i].Y);
						}

						MapInfo.Geometry.LineString outLineString = new MapInfo.Geometry.LineString(csys, pts);
						MapInfo.Geometry.Ring outerRing = new MapInfo.Geometry.Ring(csys, outLineString);
						rings.Add(outerRing);

						if (polygon.InteriorRings != null && polygon.InteriorRings.Count > 0)
						{
							foreach (List<LegacyPoint> item in polygon.InteriorRings)
							{
								pts = new MapInfo.Geometry.DPoint[item.Count];

								for (int i = 0; i < item.Count; i++)
								{
									pts[i] = new MapInfo.Geometry.DPoint(item[i].X, item[i].Y);
								}

								MapInfo.Geometry.LineString inLineString = new MapInfo.Geometry.LineString(csys, pts);
								MapInfo.Geometry.Ring innerRing = new MapInfo.Geometry.Ring(csys, inLineString);
								rings.Add(innerRing);
							}
						}
					}

					// If the first polygon yields no rings, region stays null and the method
					// returns before later polygons are read.
					if (rings.Count > 0)
					{
						region = new MapInfo.Geometry.MultiPolygon(csys, rings.ToArray());
					}

					if (region == null)
					{
						return;
					}
				}
			}
			// Default area: a 1-pixel black outline with pattern 2 and SimpleInterior(1).
			MapInfo.Styles.AreaStyle regionStyle = new MapInfo.Styles.AreaStyle(
				new MapInfo.Styles.SimpleLineStyle(new MapInfo.Styles.LineWidth(1, MapInfo.Styles.LineWidthUnit.Pixel),
				2, System.Drawing.Color.Black),
				new MapInfo.Styles.SimpleInterior(1));
			if (ftrSettings.StyleOverride && ftrSettings.StyleSettings != null &&
				ftrSettings.StyleSettings.RegionSettings != null)
			{
				regionStyle = ftrSettings.StyleSettings.RegionSettings.GetAreaStyle();
			}
			// A null override style from GetAreaStyle means nothing is inserted.
			if (region != null && regionStyle != null)
			{
				MapInfo.Data.Feature cosmeticFeature = new MapInfo.Data.Feature(region, regionStyle);
				if (cosmeticFeature == null)
				{
					return;
				}
				flyr.Table.InsertFeature(cosmeticFeature);
			}
		}

		/// <summary>
		/// Inserts a legacy text object whose top-left corner is the first stored point, then
		/// writes the font size into the inserted row's "FontSize" column.
		/// </summary>
		private void CreateFeatureText(MapInfo.Mapping.Map map, MapInfo.Mapping.FeatureLayer flyr,
			LegacyCosmeticFeature ftrSettings)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			if (ftrSettings.Points.Count == 0)
			{
				return;
			}
			int pointsCount = ftrSettings.Points.Count;
			bool isEmpty = string.IsNullOrEmpty(ftrSettings.Text);
			// Default text style: Arial Narrow 8.25, black on white.
			MapInfo.Styles.TextStyle textStyle = new MapInfo.Styles.TextStyle(
				new MapInfo.Styles.Font("Arial Narrow", (double)8.25, System.Drawing.Color.Black, System.Drawing.Color.White,
					MapInfo.Styles.FontFaceStyle.Normal,
					MapInfo.Styles.FontWeight.Regular,
					MapInfo.Styles.TextEffect.None,
					MapInfo.Styles.TextDecoration.None,
					MapInfo.Styles.TextCase.Normal,
					false, false));

			//Check the archtecture issue -
			//Widget sets the style to text type, but the style type for
			//this feature is "Style: TextStyle: FilledInterior", so
			//we should create a new one instead of using style attribute.
			if (ftrSettings.StyleOverride && ftrSettings.StyleSettings != null &&
				ftrSettings.StyleSettings.TextSettings != null)
			{
				textStyle = ftrSettings.StyleSettings.TextSettings.GetTextStyle();
			}

			// The text is created against the map and the chosen font, so its size on the map
			// follows that font.
			MapInfo.Geometry.DPoint dpt = new MapInfo.Geometry.DPoint(ftrSettings.Points[0].X, ftrSettings.Points[0].Y);
			MapInfo.Geometry.LegacyText labelText = MapInfo.Text.TextFactory.CreateLegacyText(map.GetDisplayCoordSys(),
				dpt, MapInfo.Text.Alignment.TopLeft, ftrSettings.Text, map, textStyle.Font);

			if (labelText == null)
			{
				return;
			}
			MapInfo.Data.Feature mapInfoFeature = new MapInfo.Data.Feature(labelText, textStyle);
			if (mapInfoFeature == null)
			{
				return;
			}
			// InsertFeature returns the new row's key; it is used to fetch the stored row back so
			// the column can be set.
			MapInfo.Data.Key currKey = flyr.Table.InsertFeature(mapInfoFeature);
			//Add FontSize column for resizing the text. If we use the method #2, the size
			//is reset after zoom in/out map. 
			if (currKey != null)
			{
				// The key's string form is placed in an MI_Key where clause.
				MapInfo.Data.SearchInfo searchInfo = MapInfo.Data.SearchInfoFactory.SearchWhere("MI_Key = '" + currKey + "'");
				mapInfoFeature = MapInfo.Engine.Session.Current.Catalog.SearchForFeature(flyr.Table, searchInfo);

				if (mapInfoFeature != null)
				{
					mapInfoFeature["FontSize"] = textStyle.Font.Size.ToString();
					mapInfoFeature.Update();
				}
			}
		}

		/// <summary>
		/// Applies _savedMapView and falls back to the whole visible map when SetMapView rejects
		/// it.
		/// </summary>
		private void LoadLegacyMapView()
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			if (SetMapView(_savedMapView.CenterX, _savedMapView.CenterY, _savedMapView.Zoom) == false)
			{
				ViewEntireMap();
			}
		}

		#endregion

		#region New Map

		/// <summary>
		/// Writes a header row and then child rows. The header holds zoom, center, the legend flag
		/// (control only) and the first scale bar's position, XML-serialized; the child rows are
		/// written only when the insert returns an ID above 0. Returns -1 when there is no map.
		/// </summary>
		private int SaveNewSavedMapInfo(int parentID, string mapName, string mapID, int userID, SavedMapType mapType)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			int savedID = -1;
			MapInfo.Mapping.Map map = null;
			if (MapControl != null)
			{
				map = MapControl.Map.Map;
			}
			else if (MapInfoMap != null)
			{
				map = MapInfoMap;
			}

			if (map != null)
			{
				SavedMapInfo mapInfo = new SavedMapInfo();
				mapInfo.Zoom = map.Zoom.Value;
				mapInfo.CenterLon = map.Center.x;
				mapInfo.CenterLat = map.Center.y;
				// Without a control the legend flag stays false.
				mapInfo.ShowLegendOnMap = false;
				if (MapControl != null)
					mapInfo.ShowLegendOnMap = MapControl.isLegendOnMap;
				mapInfo.ShowScaleBarOnMap = false;
				// Only the first scale bar adornment is recorded; the loop stops there.
				foreach (var adornment in map.Adornments)
				{
					if (adornment is MapInfo.Mapping.ScaleBarAdornment)
					{
						{
							mapInfo.ShowScaleBarOnMap = true;
							var adn = adornment as MapInfo.Mapping.ScaleBarAdornment;
							mapInfo.ScaleBarPosX = adn.Location.X;
							mapInfo.ScaleBarPosY = adn.Location.Y;
							break;
						}
					}
				}

				string outString = string.Empty;
				// The XML bytes are turned into a string with MapState.UTF8ByteArrayToString;
				// loaders reverse this with StringToUTF8ByteArray.
				using (MemoryStream ms = new MemoryStream())
				{
					XmlSerializer xSer = new XmlSerializer(typeof(SavedMapInfo));
					xSer.Serialize(ms, mapInfo);
					outString = MapState.UTF8ByteArrayToString(ms.ToArray());
					ms.Flush();
					ms.Close();
				}

				savedID = SQLDBManager.Instance.InsertSavedMapSettingsIntoDB(parentID, mapName, outString, mapID, userID, mapType);

				// Child rows: one per layer, then feature rows for the cosmetic, outline and
				// clip-region layers under their own keys.
				if (savedID > 0)
				{
					SaveNewSavedMapLayers(savedID, map);
					SaveNewSavedMapLayerFeatures(savedID, map, "User Defined Features", MapsLayerKeys.CosmeticSettings);
					SaveNewSavedMapLayerFeatures(savedID, map, "Outline", MapsLayerKeys.OutlineSettings);
					SaveNewSavedMapLayerFeatures(savedID, map, "Selected_Area", MapsLayerKeys.ClipRegionSettings);
					bool enabled = false;
					MapInfo.Mapping.FeatureLayer flyr = (MapInfo.Mapping.FeatureLayer)map.Layers["Selected_Area"];
					if (flyr != null)
					{
						enabled = flyr.Enabled;
					}
					// Stored as bool.ToString ("True" or "False"), which LoadNewSavedMapInfo reads
					// back with bool.Parse; a missing clip layer stores "False".
					SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(enabled.ToString(), savedID, MapsLayerKeys.ClipRegionEnabled, "");
				}
			}
			return savedID;
		}

		/// <summary>
		/// Saves one row per map layer under LayerSettings, keyed "1", "2" and so on. After that it
		/// saves a single string of every layer's position.
		/// </summary>
		private void SaveNewSavedMapLayers(int savedID, MapInfo.Mapping.Map map)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			LayerManager _layerManager = new LayerManager(map);
			MapInfo.Mapping.LabelLayer labelLayer = _layerManager.GetLabelLayer("Labels", true);
			MapInfo.Mapping.LabelSource labelSource = null;
			string outString = string.Empty;
			SavedMapLayer mapLayer = null;
			// Raised only for saved layers, so the keys have no gaps; LoadNewSavedMapLayers stops
			// at the first missing key and depends on this.
			int index = 1;
			//Save Map Layers
			foreach (MapInfo.Mapping.IMapLayer layer in map.Layers)
			{
				//Skip This is not a Map Layer
				if (layer.Alias == "User Defined Features" ||
					   layer.Alias == "Selected_Area" || layer.Alias == "LANVARIOThemeLayer" ||
					   layer.Alias == "cbank2" ||
					   layer.Alias == "LANVARIOTempPieLayer" ||
					   layer.Alias == "LANVARIOTempDotDensityLayer" ||
					   layer.Alias == "LANVARIOTempThematicOverlayLayer"
					)
				{
					// Cosmetic and clip-region layers are stored as feature rows instead; the
					// other listed aliases are not saved as layers.
					continue;
				}

				mapLayer = new SavedMapLayer(layer);
				if (layer is MapInfo.Mapping.FeatureLayer)
				{
					MapInfo.Mapping.FeatureLayer flyr = (MapInfo.Mapping.FeatureLayer)layer;
					if (flyr.Modifiers != null && flyr.Modifiers.Count > 0)
					{
						foreach (MapInfo.Mapping.FeatureStyleModifier item in flyr.Modifiers)
						{
							if (item is MapInfo.Mapping.FeatureOverrideStyleModifier)
							{
								// Only the first override modifier of a layer is saved.
								mapLayer.StyleOverride = new SavedMapStyleOverride(item as MapInfo.Mapping.FeatureOverrideStyleModifier);
								break;
							}
						}
					}
					// The label source found for the layer's table, if any, is saved with it.
					if (labelLayer != null)
					{
						labelSource = _layerManager.GetLabelSource(labelLayer, flyr.Table);
						if (labelSource != null)
						{
							mapLayer.LabelSource = new SavedMapLabelSource(labelSource);
						}
					}
				}

				outString = string.Empty;
				using (MemoryStream ms = new MemoryStream())
				{
					XmlSerializer xSer = new XmlSerializer(typeof(SavedMapLayer));
					xSer.Serialize(ms, mapLayer);
					outString = MapState.UTF8ByteArrayToString(ms.ToArray());
					ms.Flush();
					ms.Close();
				}

				SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(outString, savedID,
					MapsLayerKeys.LayerSettings, "" + index);
				index++;
			}

			// Covers every layer, skipped ones too, as name-or-alias plus index. Example: layers
			// Labels, Streets, Outline give "Labels|0;Streets|1;Outline|2" once the trailing
			// semicolon is trimmed.
			string tempLayerPositions = string.Empty;
			foreach (MapInfo.Mapping.IMapLayer layer in map.Layers)
			{
				if (layer.Name == "Labels")
				{
					// The label layer is recorded by its Name; every other layer by its Alias.
					tempLayerPositions += layer.Name + "|" + map.Layers.IndexOf(layer) + ";";
				}
				else
				{
					tempLayerPositions += layer.Alias + "|" + map.Layers.IndexOf(layer) + ";";
				}
			}

			if (!string.IsNullOrEmpty(tempLayerPositions))
			{
				tempLayerPositions = tempLayerPositions.TrimEnd(new char[] { ';' });

				SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(tempLayerPositions, savedID,
					MapsLayerKeys.TempLayersPositions, "");

			}

		}

		/// <summary>
		/// Copies every row of the named layer into a LegacyCosmeticInfo, so new-format feature
		/// rows use the same XML shape that LoadLegacyLayerFeatures replays. A missing or empty
		/// layer writes no row, and LoadNewSavedMapLayerFeatures then returns false for that key.
		/// </summary>
		private void SaveNewSavedMapLayerFeatures(int savedID, MapInfo.Mapping.Map map, string layerName, MapsLayerKeys layerKey)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			MapInfo.Mapping.FeatureLayer flyr = (MapInfo.Mapping.FeatureLayer)map.Layers[layerName];
			if (flyr == null || flyr.Table == null)
			{
				return;
			}
			LegacyCosmeticInfo cosmeticInfo = new LegacyCosmeticInfo();
			cosmeticInfo.TotalFeatures = 0;

			MapInfo.Data.IResultSetFeatureCollection _fc = null;
			try
			{
				// All rows with all columns are searched so that each LegacyCosmeticFeature is
				// built from a full feature.
				MapInfo.Data.SearchInfo searchInfo = MapInfo.Data.SearchInfoFactory.SearchAll();
				searchInfo.QueryDefinition.SetColumns(new string[] { "*" });
				_fc = MapInfo.Engine.Session.Current.Catalog.Search(flyr.Table, searchInfo);
				LegacyCosmeticFeature item;
				foreach (var ftr in _fc)
				{
					item = new LegacyCosmeticFeature((MapInfo.Data.Feature)ftr);
					cosmeticInfo.Features.Add(item);
					cosmeticInfo.TotalFeatures++;
				}
			}
			catch
			{
				throw;
			}
			finally
			{
				// The result set is cleared and closed whether or not the copy succeeds.
				if (_fc != null)
				{
					_fc.Clear();
					_fc.Close();
				}
			}
			if (cosmeticInfo.TotalFeatures > 0)
			{
				string outString = string.Empty;
				using (MemoryStream ms = new MemoryStream())
				{
					XmlSerializer xSer = new XmlSerializer(typeof(LegacyCosmeticInfo));
					xSer.Serialize(ms, cosmeticInfo);
					outString = MapState.UTF8ByteArrayToString(ms.ToArray());
					ms.Flush();
					ms.Close();
				}
				SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(outString, savedID, layerKey, "");
			}
		}

		/// <summary>
		/// Loads the settings from database into map. 
		/// </summary>
		/// <param name="savedID">The saved ID.</param>
		/// <param name="settings">The settings.</param>
		/// <param name="useAsTemplate">if set to <c>true</c> [use as template].</param>
		private void LoadNewSavedMapInfo(int savedID, string settings, bool useAsTemplate)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			// Order: pick the map, check the data path, deserialize, fix the view to restore,
			// clear the map, register the data connection, rebuild the special layers, then load
			// the outline, layers, view, cosmetic features, send-to-back list, clip region and
			// legend. Each step expects the layers built by the earlier ones.
			try
			{
				MapInfo.Mapping.Map map = null;
				if (MapControl != null)
				{
					map = MapControl.Map.Map;
					// Events are disabled before the early returns below, which sit inside try, so
					// finally turns them back on.
					MapControl.MapViewChangedEventDisabled = true;
				}
				else if (MapInfoMap != null)
				{
					map = MapInfoMap;
				}
				if (map == null ||
					string.IsNullOrEmpty(settings))
				{
					return;
				}

				string mapDataPath = MapDataPath;
				if (MapControl != null)
				{
					mapDataPath = MapControl.MapDataPath;
				}
				// Returns before ClearMap, so a missing data path leaves the current map in place.
				if (string.IsNullOrEmpty(mapDataPath))
				{
					return;
				}

				SavedMapInfo mapInfo = null;

				// Every "&#x1" sequence is stripped before deserializing, because XmlSerializer
				// rejects that control-character reference.
				settings = settings.Replace("&#x1", "");
				using (MemoryStream ms = new System.IO.MemoryStream(MapState.StringToUTF8ByteArray(settings)))
				{
					XmlSerializer xSer = new XmlSerializer(typeof(SavedMapInfo));
					mapInfo = (SavedMapInfo)xSer.Deserialize(ms);
					ms.Flush();
					ms.Close();
				}

				if (mapInfo == null)
				{
					return;
				}
				//Map View
				if (!useAsTemplate)
				{
					// A normal open uses the stored view.
					_savedMapView.Zoom = mapInfo.Zoom;
					_savedMapView.CenterX = mapInfo.CenterLon;
					_savedMapView.CenterY = mapInfo.CenterLat;
				}
				else
				{
					// A template open keeps the current view and takes only the content.
					_savedMapView.Zoom = map.Zoom.Value;
					_savedMapView.CenterX = map.Center.x;
					_savedMapView.CenterY = map.Center.y;
				}

				//Clear Map
				ClearMap();
				//Create Named Connection
				CreateMapDataPathNamedConnection();

				#region Removing Existing Cosmetic, Outline Layer
				//Delete Cosmetic Layer
				ShapeManager sm = null;
				// Cosmetic and outline layers are deleted and recreated here, where the legacy
				// loader only clears them; sm stays null without a control.
				if (MapControl != null)
				{
					sm = new ShapeManager(MapControl);
					sm.DeleteCosmeticLayer();
					sm.CreateCosmeticLayer();

					sm.DeleteOutlineLayer();
					sm.CreateOutlineLayer();

					sm.ClearDisplaySelectedLayer();
					sm.CreateDisplaySelectedLayer();
				}
				#endregion

				//Outline Selection only happens with ListManager
				if (!LoadNewSavedMapLayerFeatures(savedID, map, "Outline", MapsLayerKeys.OutlineSettings))
				{
					// No stored outline row means the fresh outline layer is cleared.
					if (sm != null)
					{
						sm.ClearOutlineLayer();
					}
				}

				//2. Load Themes, Special Layers
				LoadNewSavedMapLayers(savedID, map, mapDataPath);


				//5. View Settings
				if (!SetMapView(_savedMapView.CenterX, _savedMapView.CenterY, _savedMapView.Zoom))
				{
					// The view is set once the data layers exist, so a rejected saved view can
					// fall back to their combined bounds.
					ViewEntireMap();
				}

				//4. User Defined Features
				LoadNewSavedMapLayerFeatures(savedID, map, "User Defined Features", MapsLayerKeys.CosmeticSettings);

				// Fills ThemeManager's send-to-back list from the saved theme settings.
				LoadNewSavedMapSendToBackList(savedID, map); //Loading Themes

				bool found = LoadNewSavedMapLayerFeatures(savedID, map, "Selected_Area", MapsLayerKeys.ClipRegionSettings);
				//6. If clip region was created it always have features, but if user created
				//the clip region and cleared it, then there wouldn't be any faetures to load from 
				//a saved map info. So check if the selected area has ClipRegionEnabled info in 
				//the Maps_Layers. If it is true and not features were found, load selted area
				//from the user.
				settings = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, MapsLayerKeys.ClipRegionEnabled, "");
				// A stored flag overrides whether clip features were found. Example: features
				// saved but flag "False" gives found false, so the clip turns off and the display
				// layer is deleted.
				if (!string.IsNullOrEmpty(settings))
				{
					found = bool.Parse(settings);
				}

				if (MapControl != null)
				{
					MapControl.ClipRegionOnOff(found);
					MapControl.DisplaySelectedAreaChanged(found);

					if (!found)
					{
						// sm is non-null here because it was created whenever MapControl is set.
						sm.DeleteDisplaySelectedLayer();
					}
				}

				if (MapControl != null)
				{
					MapControl.MapViewChangedEventDisabled = false;

					// Both branches reload and show the legend; they differ only in the flags
					// passed to the control.
					if (mapInfo.ShowLegendOnMap)
					{
						MapControl.isLegendOnMap = false;
						MapControl.ShowLegendOnMapChanged(true);
						MapControl.LoadLegend();
						MapControl.ShowLegendOnMap();
						MapControl.isFirstTimeSetLayoutForLegend = true;
					}
					else
					{
						MapControl.isLegendOnMap = true;
						MapControl.ShowLegendOnMapChanged(false);
						MapControl.LoadLegend();
						MapControl.ShowLegendOnMap();
					}
					// Restores the scale bar state and position saved with the header.
					MapControl.ShowScaleBarOnMap(mapInfo.ShowScaleBarOnMap, mapInfo.ScaleBarPosX, mapInfo.ScaleBarPosY);

					//State the boundary the LZ Map when opening
					MapState.currentResultSetFeatureCollection = new MapInfo.Geometry.Envelope(MapControl.Map.Map.GetDisplayCoordSys(), MapControl.Map.Map.Bounds);
				}

			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			finally
			{
				if (MapControl != null)
				{
					// Turns events back on after success, early return or exception.
					MapControl.MapViewChangedEventDisabled = false;
				}
			}
		}

		/// <summary>
		/// Reads a "name|bool;..." string into ThemeManager's send-to-back list. Example:
		/// "Streets|True;Rivers|False" adds Streets true and Rivers false. Returns false, and
		/// leaves the list as it was, when no row exists.
		/// </summary>
		public bool LoadNewSavedMapSendToBackList(int savedID, MapInfo.Mapping.Map map)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			string settings = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedID, MapsThemeKeys.SendToBackControls, "");
			if (!string.IsNullOrEmpty(settings))
			{
				string[] sendToBackList = Regex.Split(settings, ";");
				string name;
				string val;
				int pos;

				// The list is emptied only when a stored string exists.
				ThemeManager.Instance.SendToBackCTL.Clear();
				for (int i = 0; i < sendToBackList.Length; i++)
				{
					// Splits at the first '|'; entries without one are skipped, and the value must
					// parse with bool.Parse.
					pos = sendToBackList[i].IndexOf('|');
					if (pos >= 0)
					{
						name = sendToBackList[i].Substring(0, pos);
						val = sendToBackList[i].Substring(pos + 1);
						ThemeManager.Instance.SendToBackCTL.Add(name, Boolean.Parse(val));
					}
				}

				return true;
			}

			return false;
		}

		/// <summary>
		/// Restores stored manual labels by placing them into a new LegacyMapInfo just long enough
		/// for LoadLegacyManualLabels. Any legacy settings loaded earlier are lost, so the
		/// GetLegacy* getters return their defaults afterwards. Returns false when no row exists.
		/// </summary>
		public bool LoadNewSavedMapManualLabels(int savedID, MapInfo.Mapping.Map map)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			string settings = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, MapsLayerKeys.ManualLabelSettings, "");
			if (!string.IsNullOrEmpty(settings))
			{
				settings = settings.Replace("&#x1", "");
				LegacyManualLabelValue manualLabelValue = null;
				using (MemoryStream ms = new System.IO.MemoryStream(MapState.StringToUTF8ByteArray(settings)))
				{
					XmlSerializer xSer = new XmlSerializer(typeof(LegacyManualLabelValue));
					manualLabelValue = (LegacyManualLabelValue)xSer.Deserialize(ms);
					ms.Flush();
					ms.Close();
				}
				// LoadLegacyManualLabels reads only ManualLabelValueSettings, so an otherwise
				// empty LegacyMapInfo is enough.
				_legacyManager.MapInfoSettings = new LegacyMapInfo();
				_legacyManager.MapInfoSettings.ManualLabelValueSettings = manualLabelValue;

				LoadLegacyManualLabels(map);

				//Set null afterwards since when opening a new map, it checks if legacyManager's
				//mapInfoSettings is not null always, so there wouldn't be a chance to get the layers
				//for the saved map. 
				_legacyManager.MapInfoSettings = null;

				return true;
			}
			return false;
		}

		/// <summary>
		/// Re-applies the last stored view; the result is ignored and there is no fallback to the
		/// whole map.
		/// </summary>
		public void SetSavedMapView()
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			SetMapView(_savedMapView.CenterX, _savedMapView.CenterY, _savedMapView.Zoom);
		}

		/// <summary>
		/// Loads the New Saved Map Layers.
		/// </summary>
		/// <param name="map">The map.</param>
		/// <param name="mapDataPath">The map data path.</param>
		private void LoadNewSavedMapLayers(int savedID, MapInfo.Mapping.Map map, string mapDataPath)
		{
			// Reads LayerSettings rows keyed "1", "2" and so on until the first empty one; a gap
			// stops loading there. Each row is deserialized, turned into a layer and given its
			// visibility, style override and label source.
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));

			LayerManager _layerManager = new LayerManager(map);
			MapInfo.Mapping.LabelLayer labelLayer = _layerManager.GetLabelLayer("Labels", true);
			MapInfo.Mapping.LabelSource labelSource = null;
			int index = 1;
			string settings = string.Empty;
			SavedMapLayer savedLayer = null;
			MapInfo.Mapping.FeatureLayer layer = null;
			while (true)
			{
				settings = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID,
					MapsLayerKeys.LayerSettings, "" + index);

				// An empty or missing row ends the loop.
				if (string.IsNullOrEmpty(settings))
				{
					break;
				}

				settings = settings.Replace("&#x1", "");
				savedLayer = null;
				using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(settings)))
				{
					XmlSerializer xSer = new XmlSerializer(typeof(SavedMapLayer));
					savedLayer = (SavedMapLayer)xSer.Deserialize(ms);
					ms.Flush();
					ms.Close();
				}

				if (savedLayer != null)
				{
					// A saved layer whose data cannot be found yields null and is skipped.
					layer = GetFeatureLayer(map, mapDataPath, savedLayer);
					if (layer != null)
					{
						savedLayer.SetLayerVisibility(layer);

						if (savedLayer.StyleOverride != null)
						{
							MapInfo.Mapping.FeatureStyleModifier modifier = savedLayer.StyleOverride.GetFeatureOverrideStyleModifier();
							if (modifier != null)
							{
								layer.Modifiers.Append(modifier);
							}
						}

						if (labelLayer != null && savedLayer.LabelSource != null)
						{
							labelSource = _layerManager.CreateLabelSource(labelLayer, layer.Table,
								savedLayer.LabelSource.Name);
							if (labelSource != null)
							{
								// The label source is created under its saved name, then the saved
								// settings are copied onto it.
								savedLayer.LabelSource.SetLabelSource(ref labelSource);
							}
						}
					}
				}
				index++;
			}
		}


		/// <summary>
		/// Resolves the active map and, when a branch-mapping row exists for savedMapID,
		/// deserializes it into a BranchMappingSettings after removing the same "&amp;#x1" sequence
		/// as the other loaders.
		/// </summary>
		public void ApplyBranchLayerSettings(int savedMapID)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			MapInfo.Mapping.Map map = null;
			if (MapControl != null)
			{
				map = MapControl.Map.Map;
			}
			else if (MapInfoMap != null)
			{
				map = MapInfoMap;
			}
			if (map == null)
			{
				return;
			}

			BranchMappingSettings branchSettings = null;
			//Load Setting from Table
			string settings = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.BranchMappingSettings, "");
			if (!string.IsNullOrEmpty(settings))
			{
				settings = settings.Replace("&#x1", "");
				using (MemoryStream ms = new System.IO.MemoryStream(MapState.StringToUTF8ByteArray(settings)))
				{
					XmlSerializer xSer = new XmlSerializer(typeof(BranchMappingSettings));
					branchSettings = (BranchMappingSettings)xSer.Deserialize(ms);
					ms.Flush();
					ms.Close();
				}
			}

		}
		#endregion

		#region Layer Preference Settings
		/// <summary>
		/// Applies the current user's stored per-layer preferences to the feature and image layers
		/// already in the given map. For each layer whose alias has a settings row, it restores
		/// visibility, replaces all modifiers with the saved override and recreates the label
		/// source.
		/// </summary>
		internal void LoadLayerPrefrenceSettings(MapInfo.Mapping.Map map)
		{

			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));

			SavedMapLayer savedLayer = null;
			try
			{

				LayerManager _layerManager = new LayerManager(map);
				MapInfo.Mapping.LabelLayer labelLayer = _layerManager.GetLabelLayer("Labels", true);
				MapInfo.Mapping.LabelSource labelSource = null;

				string mapDataPath = MapDataPath;
				if (MapControl != null)
				{
					mapDataPath = MapControl.MapDataPath;
				}

				// Filled from the user settings of MapState.CurrentUser; when null nothing is
				// applied.
				DataTable dt = null;
				//This method is global to Admin and Other users. 
				dt = SQLDBManager.Instance.GetUserSettings(MapState.CurrentUser.Id, string.Empty);

				if (dt != null)
				{
					if (dt.Rows.Count > 0)
					{
						MapInfo.Mapping.LayerType[] types = { MapInfo.Mapping.LayerType.Feature, MapInfo.Mapping.LayerType.Image };
						MapInfo.Mapping.IMapLayerFilter filter = MapInfo.Mapping.MapLayerFilterFactory.FilterByLayerType(types);
						// Only feature and image layers are enumerated; the same aliases skipped
						// when saving are skipped here.
						foreach (MapInfo.Mapping.FeatureLayer layer in map.Layers.GetMapLayerEnumerator(filter))
						{
							//Skip This is not a Map Layer
							if (layer.Alias == "User Defined Features" ||
								   layer.Alias == "Selected_Area" || layer.Alias == "LANVARIOThemeLayer" ||
								   layer.Alias == "cbank2" ||
								   layer.Alias == "LANVARIOTempPieLayer" ||
								   layer.Alias == "LANVARIOTempDotDensityLayer" ||
								   layer.Alias == "LANVARIOTempThematicOverlayLayer"
								)
							{
								continue;
							}

							string settings = string.Empty;

							// Quotes in the alias are doubled for the DataTable filter, so O'Hare
							// becomes key='O''Hare'.
							DataRow[] rows = dt.Select("key='" + (layer.Alias ?? string.Empty).Replace("'", "''") + "'");
							DataTable settingDataTable = null;
							settingDataTable = new DataTable();
							settingDataTable = dt.Clone();
							foreach (DataRow row in rows)
							{
								settingDataTable.ImportRow(row);
							}

							if (settingDataTable.Rows.Count > 0)
							{

								// The second column of the first matching row holds the layer's
								// XML; further matches are ignored.
								settings = settingDataTable.Rows[0][1].ToString();
							}

							if (!string.IsNullOrEmpty(settings))
							{
								settings = settings.Replace("&#x1", "");
								savedLayer = null;
								using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(settings)))
								{
									XmlSerializer xSer = new XmlSerializer(typeof(SavedMapLayer));
									savedLayer = (SavedMapLayer)xSer.Deserialize(ms);
									ms.Flush();
									ms.Close();
								}

								if (savedLayer != null)
								{
									if (layer != null)
									{
										savedLayer.SetLayerVisibility(layer);

										if (savedLayer.StyleOverride != null)
										{
											// Existing override styles and every modifier are
											// removed before the saved one is added, so
											// preferences do not stack on repeated calls.
											_layerManager.RemoveLayerOverrideStyles(layer);

											layer.Modifiers.Clear();


											MapInfo.Mapping.FeatureStyleModifier modifier = savedLayer.StyleOverride.GetFeatureOverrideStyleModifier();
											if (modifier != null)
											{
												layer.Modifiers.Append(modifier);
											}
										}

										// Enabled has just been set from the saved visibility, so
										// hidden layers get no label source.
										if (layer.Enabled && labelLayer != null && savedLayer.LabelSource != null)
										{
											labelSource = _layerManager.CreateLabelSource(labelLayer, layer.Table,
												savedLayer.LabelSource.Name);
											if (labelSource != null)
											{
												savedLayer.LabelSource.SetLabelSource(ref labelSource);
											}
										}
									}
								}
							}
						}
					}
					// The table is cleared and disposed once every layer has been handled.
					dt.Clear();
					dt.Dispose();
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
		}
		#endregion
		/// <summary>
		/// Gets the feature layer.
		/// </summary>
		/// <param name="map">The map.</param>
		/// <param name="mapDataPath">The map data path.</param>
		/// <param name="layer">The layer.</param>
		/// <returns></returns>
		private MapInfo.Mapping.FeatureLayer GetFeatureLayer(MapInfo.Mapping.Map map, string mapDataPath,
			SavedMapLayer layer)
		{
			// Returns the map layer for a new-format saved layer. "Outline" maps to the existing
			// outline layer, only Feature and Image types can produce a layer, and any other type
			// returns null.
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			MapInfo.Mapping.FeatureLayer flyr = null;
			if (string.Compare(layer.LayerName, "Outline", true) == 0)
			{
				flyr = (MapInfo.Mapping.FeatureLayer)map.Layers["Outline"];
			}
			else
			{
				MapInfo.Data.Table table = null;
				switch (layer.LayerType)
				{
					//Normal Layer
					case MapInfo.Mapping.LayerType.Feature:
					case MapInfo.Mapping.LayerType.Image:
						// The catalog is searched by alias first, so an already open table is
						// reused.
						table = MapInfo.Engine.Session.Current.Catalog.GetTable(layer.LayerAlias);
						
						if (table == null)
						{

							// A custom coordinate alias is rebuilt through ThemeManager. If its
							// layer appears, the table is taken from it and the layer is removed;
							// if not, the control reloads custom coordinates from the current
							// file.
							if (layer.LayerAlias.StartsWith("CustCoordLayer_"))
							{
								ThemeManager.Instance.RestoreCustomCoordinateFile(layer.LayerName, null, false);
								flyr = (MapInfo.Mapping.FeatureLayer)map.Layers[layer.LayerAlias];
								if (MapControl != null && flyr == null)
								{
									MapControl.LoadCustCoordFileFromCurrentFile();
								}
								else if (flyr != null)
								{
									// Trace: the removed layer is no longer found by alias below,
									// so a new layer is built on its table and appended at the
									// end.
									table = flyr.Table;
									//Remove from the layer because
									//we need this to be inserted as CustomCoordinateFile layer later. 
									map.Layers.Remove(flyr);
								}
							}
							else
							{
								// Other aliases open alias.tab from the data path when the file
								// exists.
								string tabFile = mapDataPath + Path.DirectorySeparatorChar + layer.LayerAlias + ".tab";
								if (File.Exists(tabFile))
								{
									table = MapInfo.Engine.Session.Current.Catalog.OpenTable(tabFile,
										layer.LayerAlias);
								}
							}
						}
						// Only when nothing was found by alias is the catalog searched again by
						// layer name.
						if (table == null && flyr == null)
						{
							table = MapInfo.Engine.Session.Current.Catalog.GetTable(layer.LayerName);
						}
						if (table != null)
						{
							// An existing layer with the alias is reused; otherwise a new one is
							// appended at the end, unlike the legacy loader, which inserts at
							// index 0.
							flyr = (MapInfo.Mapping.FeatureLayer)map.Layers[layer.LayerAlias];
							if (flyr == null)
							{
								flyr = new MapInfo.Mapping.FeatureLayer(table, layer.LayerName, layer.LayerAlias);
								if (flyr != null)
								{
									//Always insert to the bottom (above the default layers by engine) to avoid any missing data
									//issue if user has edited something. We wouldn't want old data to be loaded after inserting
									//new saved map. 
									map.Layers.Insert(map.Layers.Count, flyr);
								}
							}
						}
						break;
				}
			}
			return flyr;
		}

		/// <summary>
		/// Returns true whenever a stored row exists, even if replaying it adds no features, and
		/// false when there is none; LoadNewSavedMapInfo bases its outline and clip-region
		/// decisions on this.
		/// </summary>
		private bool LoadNewSavedMapLayerFeatures(int savedID, MapInfo.Mapping.Map map, string layerName,
			MapsLayerKeys layerKey)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));

			string settings = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, layerKey, "");
			if (!string.IsNullOrEmpty(settings))
			{
				settings = settings.Replace("&#x1", "");
				LegacyCosmeticInfo cosmeticInfo = null;
				using (MemoryStream ms = new System.IO.MemoryStream(MapState.StringToUTF8ByteArray(settings)))
				{
					XmlSerializer xSer = new XmlSerializer(typeof(LegacyCosmeticInfo));
					cosmeticInfo = (LegacyCosmeticInfo)xSer.Deserialize(ms);
					ms.Flush();
					ms.Close();
				}
				LoadLegacyLayerFeatures(map, cosmeticInfo, layerName);
				return true;
			}
			return false;
		}



		#region Opening/Saving Default Map
		/// <summary>
		/// Loads the default map and returns true unless an exception escapes.
		/// </summary>
		public bool OpenDefaultMap(int userID)
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				string mapSettings = string.Empty;
				// LoadSettingsIntoMap loads WKFS.mws from the data path; the empty string passed
				// here only sizes its memory stream.
				LoadSettingsIntoMap(mapSettings);
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			return true;

		}

		/// <summary>
		/// Stores the current map as workspace text for the user; returns false when no text was
		/// produced, either because there is no map or because saving failed inside
		/// GetSettingsFromMap.
		/// </summary>
		public bool SaveDefaultMap(int userID)
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				string mapSettings = GetSettingsFromMap();
				// GetSettingsFromMap handles its own errors and returns an empty string in that
				// case, so this check is how a failure shows up here.
				if (string.IsNullOrEmpty(mapSettings))
				{
					return false;
				}

				SQLDBManager.Instance.UpdateDefaultMapSettingsInDB(userID, mapSettings);
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			return true;
		}

		/// <summary>
		/// Turns the map into workspace text. It first removes custom legends from the live map,
		/// then saves into a memory stream and decodes the bytes as ASCII. Errors are logged but
		/// not rethrown, so the caller receives an empty string.
		/// </summary>
		private string GetSettingsFromMap()
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));

			string wksp = string.Empty;
			MapInfo.Persistence.WorkSpacePersistence persistence = new MapInfo.Persistence.WorkSpacePersistence();

			using (Stream stream = new MemoryStream())
			{
				MapInfo.Mapping.Map map = null;
				try
				{

					if (MapControl != null)
					{
						map = MapControl.Map.Map;
					}
					else if (MapInfoMap != null)
					{
						map = MapInfoMap;
					}
					if (map != null)
					{
						//Remove Any old Legends with CustomLegendFrameRow
						RemoveCustomLegends(map);

						// Legends are removed first, so the saved text has no custom legends and
						// they are gone from the map afterwards as well.
						persistence.Save(map, stream);

						// The stream is rewound and read in one Read call sized to its whole
						// length.
						byte[] buffer = new byte[stream.Length];
						stream.Position = 0;
						stream.Read(buffer, 0, (int)stream.Length);
						// ASCII decoding turns every byte above 127 into '?'; if the stream begins
						// with a byte-order mark it decodes to leading '?' characters, which
						// TrimStart removes.
						wksp = System.Text.Encoding.ASCII.GetString(buffer);
						//Line Below adds a Unicode question Mark to the beginning of the string
						if (wksp.StartsWith("?"))
							wksp = wksp.TrimStart(new char[] { '?' });
					}
				}
				catch (Exception ex)
				{
					// Only logged; wksp keeps whatever value it had when the error occurred.
					ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				}
				finally
				{
					if (stream != null)
					{
						stream.Flush();
						stream.Close();
					}
				}
			}
			return wksp;
		}

		/// <summary>
		/// Removes every legend in which some frame's first row is a CustomLegendFrameRow.
		/// </summary>
		private void RemoveCustomLegends(MapInfo.Mapping.Map map)
		{
			if (map.Legends != null && map.Legends.Count > 0)
			{
				// Runs from the last index down, so removing a legend does not shift the indices
				// still to be visited.
				for (int i = map.Legends.Count - 1; i >= 0; i--)
				{
					MapInfo.Mapping.Legends.Legend _legend = map.Legends[i];
					if (_legend.Frames != null && _legend.Frames.Count > 0)
					{
						foreach (MapInfo.Mapping.Legends.LegendFrame frame in _legend.Frames)
						{
							// After a removal the frame loop ends, so the collection just changed
							// is not iterated further.
							if (frame.Rows != null && frame.Rows.Count > 0 && frame.Rows[0] is MapInfo.Mapping.Legends.CustomLegendFrameRow)
							{
								map.Legends.Remove(_legend);
								break;
							}
						}
					}
				}
			}
		}
		#endregion

		#region Saving and Opening MapWorkspace File

		/// <summary>
		/// Clears the map, registers the data connection and loads WKFS.mws from the data path into
		/// the target map. With a control it also records the loaded layers and reloads the legend.
		/// </summary>
		private void LoadSettingsIntoMap(string mapSettings)
		{
			Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
				MethodBase.GetCurrentMethod()));
			// mapSettings only sets the initial capacity of this memory stream.
			using (Stream stream = new System.IO.MemoryStream(mapSettings.Length))
			{
				using (StreamWriter writer = new StreamWriter(stream))
				{
					try
					{
						ClearMap();
						CreateMapDataPathNamedConnection();

						string mapDataPath = MapDataPath;
						if (MapControl != null)
						{
							mapDataPath = MapControl.MapDataPath;
						}
						// The path is joined with a literal backslash: data path MapData gives
						// MapData\WKFS.mws.
						MapInfo.Persistence.WorkSpaceLoader loader = new MapInfo.Persistence.WorkSpaceLoader(mapDataPath + "\\WKFS.mws");
						if (MapControl != null)
						{
							loader.Load(MapControl.Map.Map);
							// The default map's layers in their order, from which the layer
							// control puts back a layer that went missing.
							MapState.DefaultMapLayer1 = new List<MapInfo.Mapping.IMapLayer>();
							foreach (MapInfo.Mapping.IMapLayer layer in MapControl.Map.Map.Layers)
							{
								MapState.DefaultMapLayer1.Add(layer);
							}
							MapControl.LoadLegend();
						}
						else if (MapInfoMap != null)
						{
							loader.Load(MapInfoMap);
						}
					}
					catch (Exception ex)
					{
						// Load errors are logged but not rethrown, so OpenDefaultMap still returns
						// true.
						ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
					}
					finally
					{
						if (writer != null)
						{
							writer.Flush();
							writer.Close();
							writer.Dispose();
						}
						if (stream != null)
						{
							stream.Flush();
							stream.Close();
						}
					}
				}
			}
		}

		/// <summary>
		/// Returns false only when the file does not exist; otherwise it clears the map and loads
		/// the workspace, and load failures are rethrown.
		/// </summary>
		public bool OpenWorkspace(string mwsFile)
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				if (!File.Exists(mwsFile))
				{
					return false;
				}

				ClearMap();
				// The map is cleared and the "MapDataPath" connection re-registered before the
				// loader runs, the same order LoadSettingsIntoMap uses.
				CreateMapDataPathNamedConnection();

				MapInfo.Persistence.WorkSpaceLoader loader = new MapInfo.Persistence.WorkSpaceLoader(mwsFile);

				if (MapControl != null)
				{
					loader.Load(MapControl.Map.Map);

					MapControl.LoadLegend();

					MapState.currentResultSetFeatureCollection = new MapInfo.Geometry.Envelope(MapControl.Map.Map.GetDisplayCoordSys(), MapControl.Map.Map.Bounds);
				}
				else if (MapInfoMap != null)
				{
					loader.Load(MapInfoMap);
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			return true;
		}

		/// <summary>
		/// Writes the current map to the given file, replacing any existing one. Errors while
		/// saving are logged and swallowed, so it returns true even then; only errors raised
		/// outside that inner block, such as opening the file, are rethrown.
		/// </summary>
		public bool SaveWorkspace(string mwsFile)
		{
			try
			{
				Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
					MethodBase.GetCurrentMethod()));

				MapInfo.Persistence.WorkSpacePersistence persistence = new MapInfo.Persistence.WorkSpacePersistence();
				// FileMode.Create truncates an existing file, so a failed save can leave it empty.
				using (Stream stream = new FileStream(mwsFile, FileMode.Create))
				{
					try
					{
						if (MapControl != null)
						{
							persistence.Save(MapControl.Map.Map, stream);
						}
						else if (MapInfoMap != null)
						{
							persistence.Save(MapInfoMap, stream);
						}

					}
					catch (Exception ex)
					{
						// Swallowed after logging; the outer catch never sees it.
						ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
					}
					finally
					{
						if (stream != null)
						{
							stream.Flush();
							stream.Close();
						}
					}
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				throw;
			}
			return true;
		}
		#endregion

		/// <summary>
		/// Calls Dispose(true), whose nested call back into Dispose() finds the flag already set
		/// and returns, then suppresses finalization.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		private void Dispose(bool disposing)
		{
			// The flag is set before the nested Dispose call, which is what keeps that call from
			// looping.
			if (!disposed)
			{
				disposed = true;
				if (disposing)
				{
					this.Dispose();
				}
			}
			disposed = true;
		}
	}
}

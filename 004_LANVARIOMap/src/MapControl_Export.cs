/*
 * Exports the current map view to an image file, either once through a save dialog or as one step
 * of a batch where the first call asks for a file name and later calls reuse it with a per-map
 * suffix. Before each capture the grid overlays may be hidden and legend selection highlights are
 * cleared, and grid visibility is put back after saving. The print side builds a MapPrintLayout
 * form from either a legacy layout description or XML layout values stored per saved map in the
 * database, then applies and shows it. The batch target is carried between calls in isFirstSave,
 * SavedAssessmentFileName and savedAssessmentFileExt.
 */
using System;
using System.Windows.Forms;
using System.Drawing.Printing;
using System.Drawing;
using MapInfo.Mapping;
using LANVARIO.Map.Common_Helpers;
using System.Collections.Generic;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using System.Reflection;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using MapInfo.Data;
using System.IO;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map
{
	public partial class MapControl
	{
		/// <summary>
		/// Returns true when an image was written, and false when the user cancels a dialog,
		/// declines the batch warning or an exception reaches the catch; isBatch picks the batch
		/// path and isMultipleExport decides whether the batch warning may be shown.
		/// </summary>
		public bool Export(bool isBatch, bool isMultipleExport)
		{
			string[] m_Symbols = { "~", "!", "@", "#", "$", "%", "^", "&", "*", "(", ")", "+", " " };

			// Logs the declaring type and method signature on entry, the same pattern the print
			// methods below use.
			Logger.Write(
					string.Format(
							"{0}.{1}",
							MethodInfo.GetCurrentMethod().ReflectedType,
							MethodInfo.GetCurrentMethod()));
			// Any exception goes to the "ExceptionPolicy" handler and the method then returns
			// false; the finally resets the cursor on every exit, including the early returns.
			try
			{
				System.Drawing.Bitmap exportImage = null;
				SaveFileDialog oSaveFile = new SaveFileDialog();
				MapInfo.Mapping.Map currentMap = this.Map.Map;

				PrinterHelper printhelp = new PrinterHelper();

				// MapExport renders the MapInfo map by itself; its result is used only when the
				// grid was hidden and no legend sits on the map, otherwise the control surface is
				// captured instead.
				MapInfo.Mapping.MapExport mapExport = new MapInfo.Mapping.MapExport(currentMap);

				mapExport.Border = ExportBorder.Dashed;
				mapExport.BorderPen = new Pen(Color.Black, 1);
				mapExport.Format = (ExportFormat)15;
				mapExport.PixelFormat = ExportPixelFormat.Format24bpp;
				// The filter order must match the fileTypesDict keys and the save switches,
				// because FilterIndex is 1-based: "bmp" is index 1 and "psd" is index 7.
				oSaveFile.Filter = "Bitmap Image (*.bmp)|*.bmp" +
													 "|Windows Metafile (*.wmf)|*.wmf" +
													 "|Joint Photographics Experts Group Format(c) (*.jpeg)|*.jpeg" +
													 "|CompuServe Graphic Interchange Format (*.gif)|*.gif" +
													 "|Tagged Image File Format (*.tif)|*.tif" +
													 "|Portable Network Graphics Format (*.png)|*.png" +
													 "|Photoshop File Format (*.psd)|*.psd";

				Dictionary<int, string> fileTypesDict = new Dictionary<int, string>();
				fileTypesDict.Add(1, "bmp");
				fileTypesDict.Add(2, "wmf");
				fileTypesDict.Add(3, "jpeg");
				fileTypesDict.Add(4, "gif");
				fileTypesDict.Add(5, "tif");
				fileTypesDict.Add(6, "png");
				fileTypesDict.Add(7, "psd");

				// Preselects the filter whose extension equals DefaultExportImageType, ignoring
				// case; for example "PNG" matches key 6, so the dialog opens on the PNG filter,
				// and with no match FilterIndex keeps the dialog default.
				foreach (KeyValuePair<int, string> item in fileTypesDict)
				{
					if (item.Value.Equals(DefaultExportImageType, StringComparison.CurrentCultureIgnoreCase))
					{
						oSaveFile.FilterIndex = (int)item.Key;
						break;
					}
				}
				oSaveFile.Title = "Export Map As Image";

				if (!isBatch)
				{
					// The grid's visibility is read before the grid controls are hidden, so the
					// same value can be restored after a save or a cancel.
					bool isGridVisble = grid1.Visible;
					if (grid1 != null)
					{
						grid1.Visible = false;
						gridAltasControl1.Visible = false;
						gridAltasControl2.Visible = false;
						gridSpacer.Visible = false;
					}
					if ((!isBatch && oSaveFile.ShowDialog() == DialogResult.OK))
					{
						// The bitmap is sized to the map control and is either drawn into or
						// replaced by the MapExport result below.
						exportImage = new System.Drawing.Bitmap(this.map.Size.Width, this.map.Size.Height);
						// When the grid had been visible, the whole control is captured with
						// DrawToBitmap, which also draws its child controls; when a legend is on
						// the map, RemoveSelectedLegendBorder clears its highlight first and then
						// does the same capture.
						if (isGridVisble)
						{
							if (isLegendOnMap)
							{
								RemoveSelectedLegendBorder(exportImage);
							}
							else
							{
								map.DrawToBitmap(exportImage, new Rectangle(new System.Drawing.Point(0, 0), map.Size));
							}
						}
						else
						{
							if (isLegendOnMap)
							{
								RemoveSelectedLegendBorder(exportImage);
							}
							else
							{
								exportImage = (Bitmap)mapExport.Export();
							}
						}
						// DoEvents lets pending window messages, such as the repaint queued by the
						// legend invalidation, run before the wait cursor is shown for the file
						// write.
						System.Windows.Forms.Application.DoEvents();
						System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

						// FilterIndex picks the encoder; PSD has no System.Drawing ImageFormat, so
						// case 7 converts the bitmap to a Leadtools RasterImage and saves it as
						// CMYK PSD at 24 bits per pixel, and any other index falls back to BMP.
						switch (oSaveFile.FilterIndex)
						{
							case 1:
								exportImage.Save(oSaveFile.FileName, System.Drawing.Imaging.ImageFormat.Bmp);
								break;
							case 2:
								exportImage.Save(oSaveFile.FileName, System.Drawing.Imaging.ImageFormat.Wmf);
								break;
							case 3:
								exportImage.Save(oSaveFile.FileName, System.Drawing.Imaging.ImageFormat.Jpeg);
								break;
							case 4:
								exportImage.Save(oSaveFile.FileName, System.Drawing.Imaging.ImageFormat.Gif);
								break;
							case 5:
								exportImage.Save(oSaveFile.FileName, System.Drawing.Imaging.ImageFormat.Tiff);
								break;
							case 6:
								exportImage.Save(oSaveFile.FileName, System.Drawing.Imaging.ImageFormat.Png);
								break;
							case 7:
								Leadtools.RasterImage rImage = new Leadtools.RasterImage(exportImage);
								Leadtools.Codecs.RasterCodecs codec = new Leadtools.Codecs.RasterCodecs();
								codec.Save(rImage, oSaveFile.FileName, Leadtools.RasterImageFormat.PsdCmyk, 24);
								rImage.Dispose();
								codec.Dispose();
								break;
							default:
								exportImage.Save(oSaveFile.FileName, System.Drawing.Imaging.ImageFormat.Bmp);
								break;
						}
						// re-enable the grid
						exportImage.Dispose();
						// Restores the visibility captured before hiding, so a grid that was
						// already hidden stays hidden.
						if (grid1 != null)
						{
							grid1.Visible = isGridVisble;
							gridAltasControl1.Visible = isGridVisble;
							//Added for the Alta Pages Two Pages printing case
							gridAltasControl2.Visible = isGridVisble;
							gridSpacer.Visible = isGridVisble;
						}
					}
					else
					{
						// On cancel nothing is written; the grid controls are made visible again
						// as they were and the method reports false.
						if (grid1 != null)
						{
							grid1.Visible = isGridVisble;
							gridAltasControl1.Visible = isGridVisble;
							gridAltasControl2.Visible = isGridVisble;
							gridSpacer.Visible = isGridVisble;
						}
						return false;
					}
				}
				else
				{
					// Batch path: the spacer is enabled before the capture, whichever branch below
					// runs.
					gridSpacer.Enabled = true;
					//isFirstSave added to stop the save dialog box
					//The below conditions runs on first iteration of the maps in the session
					//if session has more than one maps to save as images. 
					if (!isFirstSave)
					{
						// Cancelling here, or declining the warning below, returns false while
						// isFirstSave stays false, so the next batch call shows the dialog again.
						if (oSaveFile.ShowDialog() == DialogResult.OK)
						{

							System.Data.DataTable exportsettings = null;
							string strMsg = string.Empty;
							string strMsg1 = string.Empty;
							string sValue = string.Empty;
							// The session type picks a one-letter prefix for the settings key and
							// a label to compare with the stored setting; for example an
							// assessment session gives key "AEXPORT" and label "Assessment Area
							// Maps", and with no matching session the key is just "EXPORT".
							if (ThemeManager.Instance.MapControl.IsPremiumAssessmentMapSession)
							{
								sValue = "A";
								strMsg1 = "Assessment Area Maps";
							}
							else if (ThemeManager.Instance.MapControl.IsPremiumTimeScaleMapSession)
							{
								sValue = "T";
								strMsg1 = "Time Interval Maps";
							}
							else if (ThemeManager.Instance.MapControl.IsPremiumGridAtlasMapSession)
							{
								sValue = "G";
								strMsg1 = "Grid Atlas Maps";
							}
							else if (ThemeManager.Instance.MapControl.IsPremiumBranchLocationMapSession)
							{
								sValue = "B";
								strMsg1 = "Location Maps";
							}
							// Only the first column of the first row is used, and only its text
							// before the first ':' is compared with the session label.
							exportsettings = SQLDBManager.Instance.GetUserSettings(MapState.CurrentUser.Id, sValue + "EXPORT");
							if (exportsettings != null && exportsettings.Rows.Count > 0)
							{
								strMsg = exportsettings.Rows[0][0].ToString();
							}
							warningForm = new WarnigForm("Warning – You have chosen to export a batch of maps. Please click OK to continue", sValue + "EXPORT");
							// For multiple exports the warning is shown unless the stored setting
							// starts with the session label, for example "Grid Atlas Maps:..." in
							// a grid atlas session skips it; a single export counts as accepted
							// without any dialog.
							if (isMultipleExport)
							{
								if (string.IsNullOrEmpty(strMsg) || strMsg.Split(':').GetValue(0).ToString() != strMsg1)
								{
									warningForm.ShowDialog();
								}
							}
							else
								warningForm.IsOk = true;
							// The chosen name and filter index are stored so that later batch
							// calls, which skip the dialog, write to the same folder and format.
							if ((!string.IsNullOrEmpty(strMsg) && strMsg.Split(':').GetValue(0).ToString() == strMsg1) || warningForm.IsOk)
							{
								SavedAssessmentFileName = oSaveFile.FileName;
								savedAssessmentFileExt = oSaveFile.FilterIndex;
							}
							else
							{
								return false;
							}
						}
						else
						{
							return false;
						}
					}
					// The grid state before hiding is kept to decide the capture method and to
					// restore visibility afterwards.
					bool gridVisibleflag = grid1.Visible;
					// isFirstSave is only set further down, so on the first batch call this branch
					// is skipped and the grids are hidden only when a specific grid, not "All", is
					// selected; on later calls they are always hidden.
					if (grid1 != null && isFirstSave)
					{
						grid1.Visible = false;
						//Added for the Alta Pages Two Pages printing case
						gridAltasControl1.Visible = false;
						gridAltasControl2.Visible = false;
						gridSpacer.Visible = false;
					}
					//The below condition is required for batch-mode reporting(for images), hide grids on the current map only when the current grid
					//is shown and not in the case of "All" string
					else if (grid1 != null && pmmGridAtlasMaps.GridList.SelectedItem != null
										&& !pmmGridAtlasMaps.GridList.SelectedItem.Equals("All"))
					{
						grid1.Visible = false;
						gridAltasControl1.Visible = false;
						//Added for the Alta Pages Two Pages printing case
						gridAltasControl2.Visible = false;
						gridSpacer.Visible = false;
					}
					// From here on, later batch calls skip the dialog and reuse the stored name
					// and index.
					isFirstSave = true;
					// Capture follows the same rules as the interactive path: DrawToBitmap when
					// the grid was visible or a legend is on the map, MapExport otherwise.
					exportImage = new System.Drawing.Bitmap(this.map.Size.Width, this.map.Size.Height);
					if (gridVisibleflag)
					{
						if (isLegendOnMap)
						{
							RemoveSelectedLegendBorder(exportImage);
						}
						else
						{
							map.DrawToBitmap(exportImage, new Rectangle(new System.Drawing.Point(0, 0), map.Size));
						}
					}
					else
					{
						if (isLegendOnMap)
						{
							RemoveSelectedLegendBorder(exportImage);
						}
						else
						{
							exportImage = (Bitmap)mapExport.Export();
						}
					}
					System.Windows.Forms.Application.DoEvents();
					System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

					// The stored index is used instead of oSaveFile.FilterIndex, because on later
					// calls the dialog was never shown and its index is only the preselected
					// default.
					switch (savedAssessmentFileExt)
					{
						case 1:
							// The per-map suffix is added after the base file name, followed by
							// the expected extension. For example, "C:\out\area.bmp" with a current name of "
							// North " becomes "C:\out\area_North.bmp". Whatever extension the
							// chosen name carries is replaced by the expected one, so each map in
							// the batch is written to its own file.
							exportImage.Save(GetBatchFileName(SavedAssessmentFileName, CurrentAssessmentFileName.Trim(), ".bmp"), System.Drawing.Imaging.ImageFormat.Bmp);
							break;
						case 2:
							exportImage.Save(GetBatchFileName(SavedAssessmentFileName, CurrentAssessmentFileName.Trim(), ".wmf"), System.Drawing.Imaging.ImageFormat.Wmf);
							break;
						case 3:
							exportImage.Save(GetBatchFileName(SavedAssessmentFileName, CurrentAssessmentFileName.Trim(), ".jpeg"), System.Drawing.Imaging.ImageFormat.Jpeg);
							break;
						case 4:
							exportImage.Save(GetBatchFileName(SavedAssessmentFileName, CurrentAssessmentFileName.Trim(), ".gif"), System.Drawing.Imaging.ImageFormat.Gif);
							break;
						case 5:
							exportImage.Save(GetBatchFileName(SavedAssessmentFileName, CurrentAssessmentFileName.Trim(), ".tif"), System.Drawing.Imaging.ImageFormat.Tiff);
							break;
						case 6:
							exportImage.Save(GetBatchFileName(SavedAssessmentFileName, CurrentAssessmentFileName.Trim(), ".png"), System.Drawing.Imaging.ImageFormat.Png);
							break;
						case 7:
							Leadtools.RasterImage rImage = new Leadtools.RasterImage(exportImage);
							Leadtools.Codecs.RasterCodecs codec = new Leadtools.Codecs.RasterCodecs();
							codec.Save(rImage, GetBatchFileName(SavedAssessmentFileName, CurrentAssessmentFileName.Trim(), ".psd"), Leadtools.RasterImageFormat.PsdCmyk, 24);
							rImage.Dispose();
							codec.Dispose();
							break;
						default:
							exportImage.Save(GetBatchFileName(SavedAssessmentFileName, CurrentAssessmentFileName.Trim(), ".bmp"), System.Drawing.Imaging.ImageFormat.Bmp);
							break;
					}
					// re-enable the grid
					if (grid1 != null)
					{
						grid1.Visible = gridVisibleflag;
						gridAltasControl1.Visible = gridVisibleflag;
						//Added for the Alta Pages Two Pages printing case
						gridAltasControl2.Visible = gridVisibleflag;
						gridSpacer.Visible = gridVisibleflag;
					}
				}

				return true;
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
				return false;
			}
			finally
			{
				Cursor.Current = Cursors.Default;
			}
		}

		/// <summary>
		/// Keeps the folder, drops the old extension and appends "_", the suffix and the new
		/// extension; a bare name such as "report.png" with suffix "T1" and ".gif" gives
		/// "report_T1.gif" with no folder, and an empty suffix gives "report_.gif".
		/// </summary>
		private static string GetBatchFileName(string fileName, string suffix, string extension)
		{
			return Path.Combine(Path.GetDirectoryName(fileName), Path.GetFileNameWithoutExtension(fileName) + "_" + suffix + extension);
		}

		/// <summary>
		/// Each legend control that exists, and for themed legends whose theme is set, gets its
		/// highlight cleared; the branch legend also qualifies when colorByValue is "Default". A
		/// null bitmap, as passed by ClearMapLegendSelection, only clears and skips the capture and
		/// the gray restore.
		/// </summary>
		private void RemoveSelectedLegendBorder(System.Drawing.Bitmap ExportImage)
		{
			if (map_LANVARIOLegend != null)
			{
				RemoveLegendSeletedBorder(map_LANVARIOLegend);

			}
			if (map_LANVARIOLegendRangeTheme != null && ThemeManager.Instance.GetTheme != null)
			{
				RemoveLegendSeletedBorder(map_LANVARIOLegendRangeTheme);
			}
			if (map_LANVARIOLegendPieTheme != null && ThemeManager.Instance.GetPieTheme != null)
			{
				RemoveLegendSeletedBorder(map_LANVARIOLegendPieTheme);
			}
			if (map_LANVARIOLegendDotDenstiyTheme != null && ThemeManager.Instance.GetDotDensityTheme != null)
			{
				RemoveLegendSeletedBorder(map_LANVARIOLegendDotDenstiyTheme);
			}
			if (map_LANVARIOLegendOverlayTheme != null && ThemeManager.Instance.GetThemeOverlayTheme != null)
			{
				RemoveLegendSeletedBorder(map_LANVARIOLegendOverlayTheme);
			}
			if (map_LANVARIOLegendBranchMapTheme != null && (ThemeManager.Instance.BranchMappingTheme != null || ThemeManager.Instance.colorByValue == "Default"))
			{
				RemoveLegendSeletedBorder(map_LANVARIOLegendBranchMapTheme);
			}
			if (map_LANVARIOLegendBranchGraduatedMapTheme != null
				&& ThemeManager.Instance.BranchMappingRangedTheme != null)
			{
				RemoveLegendSeletedBorder(map_LANVARIOLegendBranchGraduatedMapTheme);
			}
			// Drawing happens after the clears so the captured image has no selection highlight.
			if (ExportImage != null)
			{
				this.map.DrawToBitmap(ExportImage, new Rectangle(new System.Drawing.Point(0, 0), map.Size));
			}
			// The last selected legend gets its gray highlight back only after the capture, so the
			// screen keeps showing the selection while the file does not.
			if (ExportImage != null && lastSelectedLegendOnMap != null)
			{
				lastSelectedLegendOnMap.BackColor = System.Drawing.Color.Gray;
			}
		}

		/// <summary>
		/// Clear the selected legend border before print and export
		/// </summary>
		private void RemoveLegendSeletedBorder(LANVARIOLegendControl LegendControl)
		{
			// The invalidated area is one pixel larger on each side than the legend; a legend at
			// (10, 20) sized 100 by 50 gives a region at (9, 19) sized 102 by 52, so the border
			// pixels around it are repainted too.
			LegendControl.BackColor = System.Drawing.Color.White;
			System.Drawing.Rectangle recWithBorder = new
					System.Drawing.Rectangle(LegendControl.Left - 1, LegendControl.Top - 1, LegendControl.Width + 2, LegendControl.Height + 2);
			System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath();
			path.AddRectangle(recWithBorder);
			System.Drawing.Region region = new System.Drawing.Region(path);
			this.Map.Invalidate(region);
		}

		/// <summary>
		/// Event handler that clears legend highlights without capturing anything; exceptions go to
		/// the policy instead of reaching the caller.
		/// </summary>
		private void ClearMapLegendSelection(object sender, EventArgs e)
		{
			try
			{
				if (isLegendOnMap)
				{
					RemoveSelectedLegendBorder(null);
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
			}
		}

		/// <summary>
		/// To Draw Customize Legend With Border
		/// </summary>
		public void DrawCryptographicLegendWithBorder(Graphics g, Bitmap LegendIamge, LANVARIOLegendControl DrawingControl, int Height)
		{
			// The black fill covers the control's width and Height + 11 pixels, and the image is
			// drawn one pixel right and down with width minus 1 and Height + 10, so both end at
			// the same corner; with Left 0, Top 0, Width 100 and Height 40 the fill is 100 by 51,
			// the image is 99 by 50 at (1, 1), and only the top and left edges stay black.
			Pen bPen = new Pen(Brushes.Black, 0);

			// These rendering settings stay on the caller's Graphics after the method returns.
			g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.Half;
			g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
			g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed;
			g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
			SolidBrush blackBrush = new SolidBrush(Color.Black);
			g.FillRectangle(blackBrush, new Rectangle(DrawingControl.Left, DrawingControl.Top, DrawingControl.Width, Height + 11));
			blackBrush.Dispose();
			g.DrawImage(LegendIamge, new Rectangle(DrawingControl.Left + 1, DrawingControl.Top + 1, DrawingControl.Width - 1, Height + 10));
		}
		/// <summary>
		/// To Draw Customize Legend With Border
		/// </summary>
		public void DrawLegendWithBorder(Graphics g, Bitmap LegendIamge, LANVARIOLegendControl DrawingControl)
		{
			// Both the outline and the image sit 18 pixels below the control's Top; a 1-pixel
			// DrawRectangle covers Width + 1 by Height + 1 pixels, so its right and bottom edges
			// fall just outside the image while the image covers its left and top edges.
			Pen bPen = new Pen(Brushes.Black, 1);

			g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed;
			g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

			g.DrawRectangle(bPen, DrawingControl.Left, DrawingControl.Top + 18, DrawingControl.Width, DrawingControl.Height);
			bPen.Dispose();
			g.DrawImage(LegendIamge, new Rectangle(DrawingControl.Left, DrawingControl.Top + 18, DrawingControl.Width, DrawingControl.Height));
		}
		
		/// <summary>
		/// When CurrentSavePrintId is positive, the saved layout is loaded into this same form with
		/// show set to false, the send-to-back list is loaded and the legends are sent back, all
		/// before the modal dialog opens; the finally hides the progress bar and closes the form
		/// even after an exception.
		/// </summary>
		public void PrintMap()
		{
			MapPrintLayout print = new MapPrintLayout();
			try
			{
				IsMainPrint = true;
				Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

				
				print.MapControl = this;
				// The pie theme legend image held by ThemeManager is reset to null each time the
				// print form is opened.
				ThemeManager.Instance.LANVARIOLegendPieThemeImage = null;
				ShowProgressBar();
				SetProgressBarValue(20);
				if (CurrentSavePrintId > 0)
				{
					RestoreMapLayout(CurrentSavePrintId, print, false);
					SetProgressBarValue(30);
					_workspaceManager.LoadNewSavedMapSendToBackList(CurrentSavePrintId, this.map.Map);
					print.SendToBackLegend();
					SetProgressBarValue(100);
					HideProgressBar();
				}
				print.ShowDialog();
				WaitForResponse();
				ShowProgressBar();
				SetProgressBarValue(20);
				SetProgressBarValue(100);
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
			}
			finally
			{
				HideProgressBar();
				print.Close();
			}
		}

		/// <summary>
		/// Legacy items are converted with this control's Graphics through the Extensions helpers,
		/// X and Y separately; a later item of the same type replaces an earlier one, and theme
		/// legend types other than the four listed are ignored.
		/// </summary>
		public void RestoreMapLayout(LegacyLayoutInfo layoutInfo)
		{
			Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
			MapPrintLayout print = new MapPrintLayout();
			print.MapControl = this;

			using (Graphics g = this.CreateGraphics())
			{
				MapPrintLayout.LayoutValue drawingObject = null;
				MapPrintLayout.TitleLayoutValue titleObject = null;
				foreach (var item in layoutInfo.LayoutItems)
				{
					switch (item.LayoutType)
					{
						case LegacyLayoutType.Map:
							drawingObject = new MapPrintLayout.LayoutValue();
							drawingObject.Top = Extensions.ConvertTwipsToYPixels(g, item.Top);
							drawingObject.Left = Extensions.ConvertTwipsToXPixels(g, item.Left);
							drawingObject.Width = Extensions.ConvertTwipsToXPixels(g, item.Width);
							drawingObject.Height = Extensions.ConvertTwipsToYPixels(g, item.Height);
							print.MapLayout = drawingObject;
							break;
						case LegacyLayoutType.Title:
							titleObject = new MapPrintLayout.TitleLayoutValue();
							titleObject.Top = Extensions.ConvertTwipsToYPixels(g, item.Top);
							titleObject.Left = Extensions.ConvertTwipsToXPixels(g, item.Left);
							titleObject.Width = Extensions.ConvertTwipsToXPixels(g, item.Width);
							titleObject.Height = Extensions.ConvertTwipsToYPixels(g, item.Height);
							titleObject.Text = layoutInfo.Title;

							// Title Font Settings
							Font font = new Font("Arial Narrow", 9);
							Color color = Color.Black;
							if (layoutInfo.TitleStyleSettings != null)
							{
								font = layoutInfo.TitleStyleSettings.GetTextDrawingFont();
								color = Extensions.ConvertWin32ToARGBOpaque(layoutInfo.TitleStyleSettings.TextFontColor);
							}

							System.ComponentModel.TypeConverter fontConverter = System.ComponentModel.TypeDescriptor.GetConverter(typeof(System.Drawing.Font));
							titleObject.MapTitleFont = fontConverter.ConvertToInvariantString(font);
							titleObject.MapTitleColor = color;

							print.TitleLegendLayout = titleObject;
							break;
						case LegacyLayoutType.LayerLegend:
							drawingObject = new MapPrintLayout.LayoutValue();
							drawingObject.Top = Extensions.ConvertTwipsToYPixels(g, item.Top);
							drawingObject.Left = Extensions.ConvertTwipsToXPixels(g, item.Left);
							drawingObject.Width = Extensions.ConvertTwipsToXPixels(g, item.Width);
							drawingObject.Height = Extensions.ConvertTwipsToYPixels(g, item.Height);
							print.CartographicLegendLayout = drawingObject;
							break;
						case LegacyLayoutType.ThemeLegend:
							switch (item.ThemeType)
							{
								case LegacyThemeType.RangeSolid:
									drawingObject = new MapPrintLayout.LayoutValue();
									drawingObject.Top = Extensions.ConvertTwipsToYPixels(g, item.Top);
									drawingObject.Left = Extensions.ConvertTwipsToXPixels(g, item.Left);
									drawingObject.Width = Extensions.ConvertTwipsToXPixels(g, item.Width);
									drawingObject.Height = Extensions.ConvertTwipsToYPixels(g, item.Height);
									print.RangeThemeLegendLayout = drawingObject;
									break;
								case LegacyThemeType.Pie:
									drawingObject = new MapPrintLayout.LayoutValue();
									drawingObject.Top = Extensions.ConvertTwipsToYPixels(g, item.Top);
									drawingObject.Left = Extensions.ConvertTwipsToXPixels(g, item.Left);
									drawingObject.Width = Extensions.ConvertTwipsToXPixels(g, item.Width);
									drawingObject.Height = Extensions.ConvertTwipsToYPixels(g, item.Height);
									print.PieThemeLegendLayout = drawingObject;
									break;
								case LegacyThemeType.DotDensity:
									drawingObject = new MapPrintLayout.LayoutValue();
									drawingObject.Top = Extensions.ConvertTwipsToYPixels(g, item.Top);
									drawingObject.Left = Extensions.ConvertTwipsToXPixels(g, item.Left);
									drawingObject.Width = Extensions.ConvertTwipsToXPixels(g, item.Width);
									drawingObject.Height = Extensions.ConvertTwipsToYPixels(g, item.Height);
									print.DotDensityThemeLegendLayout = drawingObject;
									break;
								case LegacyThemeType.RangeTransparent:
									drawingObject = new MapPrintLayout.LayoutValue();
									drawingObject.Top = Extensions.ConvertTwipsToYPixels(g, item.Top);
									drawingObject.Left = Extensions.ConvertTwipsToXPixels(g, item.Left);
									drawingObject.Width = Extensions.ConvertTwipsToXPixels(g, item.Width);
									drawingObject.Height = Extensions.ConvertTwipsToYPixels(g, item.Height);
									print.OverlayThemeLegendLayout = drawingObject;
									break;
							}
							break;
					}
				}
			}

			// Only the page orientation comes from the legacy layout; the printer settings are a
			// fresh default instance.
			PrinterSettings printerSettings = new PrinterSettings();
			print.PrinterSetting = printerSettings;

			PageSettings pageSettings = new PageSettings();
			pageSettings.Landscape = layoutInfo.PrinterOrientation == LegacyLayoutPrinterOrientation.Landscape;
			print.PageSetting = pageSettings;
			print.ApplySettings(false);
			print.ShowDialog();
		}

		/// <summary>
		/// A key that has no stored value, or whose XML fails to parse, leaves that part of the
		/// form unchanged; unlike the three-argument overload, this one does not skip layouts whose
		/// Top is -1, restores no assessment map layout, calls ApplyMouseUp and shows the form
		/// modally.
		/// </summary>
		public void RestoreMapLayout(int savedMapID)
		{
			Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
			MapPrintLayout print = new MapPrintLayout();
			print.MapControl = this;

			// Map Layout
			MapPrintLayout.LayoutValue drawingObject;
			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.MapLayout);
			if (drawingObject != null)
			{
				print.MapLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.RangeThemeLegendLayout);
			if (drawingObject != null)
			{
				print.RangeThemeLegendLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.PieThemeLegendLayout);
			if (drawingObject != null)
			{
				print.PieThemeLegendLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.DotDensityThemeLegendLayout);
			if (drawingObject != null)
			{
				print.DotDensityThemeLegendLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.OverlayThemeLegendLayout);
			if (drawingObject != null)
			{
				print.OverlayThemeLegendLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.CartographicLegendLayout);
			if (drawingObject != null)
			{
				print.CartographicLegendLayout = drawingObject;
			}

			MapPrintLayout.TitleLayoutValue titleObject;
			titleObject = GetTitleLayoutValue(savedMapID, PrintLayoutKeys.TitleLegendLayout);
			if (titleObject != null)
			{
				print.TitleLegendLayout = titleObject;
			}
			PrinterSettings printerSettings = GetPrinterSettings(savedMapID, PrintLayoutKeys.PrinterSetting);
			if (printerSettings != null)
			{
				print.PrinterSetting = printerSettings;
			}

			PageSettings pageSettings = GetPageSettings(savedMapID, PrintLayoutKeys.PageSetting);
			if (pageSettings != null)
			{
				print.PageSetting = pageSettings;
			}

			print.ApplySettings(true);
			print.ApplyMouseUp();
			print.ShowDialog();
		}

		/// <summary>
		/// Restores the layout.
		/// </summary>
		/// <param name="savedMapID">saved map identifier.</param>
		/// <param name="print">The print.</param>
		/// <param name="show">if set to <c>true</c> [show].</param>
		public void RestoreMapLayout(int savedMapID, MapPrintLayout print, bool show)
		{
			// A stored layout whose Top is -1 is skipped for every legend, but not for the map
			// layout; the form is shown modeless only when show is true, which PrintMap leaves
			// false and follows with its own ShowDialog.
			Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
			print.MapControl = this;

			// Map Layout
			MapPrintLayout.LayoutValue drawingObject;
			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.MapLayout);
			if (drawingObject != null)
			{
				print.MapLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.RangeThemeLegendLayout);
			if (drawingObject != null && drawingObject.Top != -1)
			{
				print.RangeThemeLegendLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.PieThemeLegendLayout);
			if (drawingObject != null && drawingObject.Top != -1)
			{
				print.PieThemeLegendLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.DotDensityThemeLegendLayout);
			if (drawingObject != null && drawingObject.Top != -1)
			{
				print.DotDensityThemeLegendLayout = drawingObject;
			}
			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.OverlayThemeLegendLayout);
			if (drawingObject != null && drawingObject.Top != -1)
			{
				print.OverlayThemeLegendLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.CartographicLegendLayout);
			if (drawingObject != null && drawingObject.Top != -1)
			{
				print.CartographicLegendLayout = drawingObject;
			}

			drawingObject = GetLayoutValue(savedMapID, PrintLayoutKeys.AssessmentMapLegendLayout);
			if (drawingObject != null && drawingObject.Top != -1)
			{
				print.AssessmentMapLayout = drawingObject;
			}
			MapPrintLayout.TitleLayoutValue titleObject;
			titleObject = GetTitleLayoutValue(savedMapID, PrintLayoutKeys.TitleLegendLayout);
			if (titleObject != null)
			{
				print.TitleLegendLayout = titleObject;
			}
			PrinterSettings printerSettings = GetPrinterSettings(savedMapID, PrintLayoutKeys.PrinterSetting);
			if (printerSettings != null)
			{
				print.PrinterSetting = printerSettings;
			}

			PageSettings pageSettings = GetPageSettings(savedMapID, PrintLayoutKeys.PageSetting);
			if (pageSettings != null)
			{
				print.PageSetting = pageSettings;
			}

			print.ApplySettings(true);
			if (show)
			{
				print.Show();
			}
		}

		/// <summary>
		/// Returns null when nothing is stored for the key or when deserialization throws, in which
		/// case the exception goes to the policy; otherwise the stored XML is converted to UTF-8
		/// bytes and read with an XmlSerializer for LayoutValue.
		/// </summary>
		private MapPrintLayout.LayoutValue GetLayoutValue(int savedMapID, PrintLayoutKeys layoutKey)
		{
			MapPrintLayout.LayoutValue drawingObject = null;
			string settings = SQLDBManager.Instance.GetPrintLayoutSettingsFromDB(savedMapID, layoutKey);
			if (!string.IsNullOrEmpty(settings))
			{
				
				// The "&#x1" text is removed before parsing, because the XmlSerializer rejects
				// that control-character reference.
				settings = settings.Replace("&#x1", "");
				using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(settings)))
				{
					try
					{
						var xml = new System.Xml.Serialization.XmlSerializer(typeof(MapPrintLayout.LayoutValue));
						drawingObject = (MapPrintLayout.LayoutValue)xml.Deserialize(stream);
					}
					catch (Exception ex)
					{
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
			return drawingObject;
		}
	}
}

/*
 * Converts a MapInfo feature into a record of its legacy form: a feature type, a LegacyStyle, and
 * either a list of points or, for multipolygons, a list of polygons. The constructor reads the
 * style first, and the style's class alone sets FeatureType. A geometry reader is then picked by
 * that type. A reader that finds a geometry of an unexpected class adds nothing, so TotalPoints
 * and Points are left untouched.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
    public class LegacyCosmeticFeature: IDisposable 
    {
        private bool disposed = false;

        /// <summary>
        /// A collection that contains a list of points
        /// </summary>
        public List<LegacyPoint> Points;

        /// <summary>
        /// A collection that contains a list of polygons
        /// </summary>
        public List<LegacyFeaturePolygon> Polygons;

        /// <summary>
        /// The Style settings for this feature
        /// </summary>
        public LegacyStyle StyleSettings;

        public string SettingsName { get ; set ; }

        public string Text { get ; set ; }

        public LegacyFeatureType FeatureType { get ; set ; }

        public double LineLength { get ; set ; }

        public bool StyleOverride { get ; set ; }

        public int TotalPoints { get ; set ; }

        public int TotalPolygons { get ; set ; }

        /// <summary>
        /// Polygons stays null until a multipolygon region is read.
        /// </summary>
        public LegacyCosmeticFeature()
        {
            Points = new List<LegacyPoint>();
        }

        public LegacyCosmeticFeature(MapInfo.Data.Feature ftr)
        {
            Points =  new List<LegacyPoint>();
            
            // A null feature leaves an empty record with FeatureType at its default value.
            if (ftr == null)
                return;
			
			// The text size must be read before the style, because only the text style constructor
			// takes a size.
			double sizetext = GetTextSize(ftr);
			GetLegacyStyle(ftr.Style, sizetext);
            StyleOverride = true;
			
			switch(FeatureType)
			{
				case (LegacyFeatureType.Line):
					GetLinePoints(ftr.Geometry);
					break;
				
				case (LegacyFeatureType.Region):
					GetRegionPoints(ftr.Geometry);
					break;
				
				case (LegacyFeatureType.Symbol):
					GetSymbolPoints(ftr.Geometry);
					break;
				
				case (LegacyFeatureType.Text):
					GetTextPoints(ftr.Geometry);
					break;
			}
		}

		/// <summary>
		/// Stores one point, at the x1 and y2 corner of the text bounds, along with the caption.
		/// </summary>
		private void GetTextPoints(MapInfo.Geometry.FeatureGeometry geo)
		{
			if (geo == null)
				return;
			
			if (geo is MapInfo.Geometry.LegacyText)
			{
				MapInfo.Geometry.LegacyText text = geo as MapInfo.Geometry.LegacyText;
				this.TotalPoints = 1;
				this.Points.Add(new LegacyPoint(text.TextBounds.x1, text.TextBounds.y2));
				this.Text = text.Caption;
			}
		}
		
		private void GetSymbolPoints(MapInfo.Geometry.FeatureGeometry geo)
		{
			if (geo == null)
				return;
			
			if (geo is MapInfo.Geometry.Point)
			{
				MapInfo.Geometry.Point point = geo as MapInfo.Geometry.Point;
				this.TotalPoints = 1;
				this.Points.Add(new LegacyPoint(point.X, point.Y));
			}
		}
		
		/// <summary>
		/// Only the first segment of the first curve is read. Each control point of that LineString
		/// becomes one point, and TotalPoints is set to their count.
		/// </summary>
		private void GetLinePoints(MapInfo.Geometry.FeatureGeometry geo)
		{
			if (geo == null)
				return;
				
			if (geo is MapInfo.Geometry.MultiCurve)
			{
				MapInfo.Geometry.MultiCurve multiCurve = geo as MapInfo.Geometry.MultiCurve;
				if (multiCurve.CurveCount > 0)
				{
					MapInfo.Geometry.CurveSegmentList curveSegmentList = (MapInfo.Geometry.CurveSegmentList)multiCurve[0];
					if (curveSegmentList.CurveSegmentCount > 0)
					{
						MapInfo.Geometry.LineString lineString = (MapInfo.Geometry.LineString)curveSegmentList[0];
						this.TotalPoints = lineString.ControlPointCount;
						for (int i = 0; i < lineString.ControlPointCount; i++)
						{
							this.Points.Add(new LegacyPoint(lineString[i]));
						}
					}
				}
			}
		}
		
		/// <summary>
		/// Geometries other than a multipolygon, rectangle or ellipse add no points.
		/// </summary>
		private void GetRegionPoints(MapInfo.Geometry.FeatureGeometry geo)
		{
			if (geo == null)
				return;
			
			// MultiPolygon
			if (geo is MapInfo.Geometry.MultiPolygon)
			{
				MapInfo.Geometry.MultiPolygon multiPoly = geo as MapInfo.Geometry.MultiPolygon;
				GetPolygons(multiPoly);
			}
			
			// Rectangle
			else if (geo is MapInfo.Geometry.Rectangle)
			{
				MapInfo.Geometry.Rectangle rect = geo as MapInfo.Geometry.Rectangle;
				GetRectanglePoints(rect);
			}
			
			// Ellipse
			else if (geo is MapInfo.Geometry.Ellipse)
			{
				MapInfo.Geometry.Ellipse ellipse = geo as MapInfo.Geometry.Ellipse;
				GetEllipsePoints(ellipse);
			}
		}

		/// <summary>
		/// TotalPoints is set to 0 because a multipolygon stores its points in each
		/// LegacyFeaturePolygon, not in Points. When there are no polygons, Polygons stays null.
		/// </summary>
		private void GetPolygons(MapInfo.Geometry.MultiPolygon multipoly) 
		{
			this.TotalPoints = 0;
			if (multipoly.PolygonCount > 0) 
			{
				this.TotalPolygons = multipoly.PolygonCount;
				this.Polygons = new List<LegacyFeaturePolygon>();
                foreach (MapInfo.Geometry.Polygon p in multipoly)
                {
                    this.Polygons.Add(new LegacyFeaturePolygon(p));
                }
			}
		}
		
		/// <summary>
		/// The corners are walked in order around the rectangle. With x1=0, y1=0, x2=2 and y2=1,
		/// the points are (0,0), (0,1), (2,1) and (2,0).
		/// </summary>
		private void GetRectanglePoints(MapInfo.Geometry.Rectangle rect)
		{
			this.TotalPoints = 4;
			this.Points.Add(new LegacyPoint(rect.Data.x1, rect.Data.y1));
			this.Points.Add(new LegacyPoint(rect.Data.x1, rect.Data.y2));
			this.Points.Add(new LegacyPoint(rect.Data.x2, rect.Data.y2));
			this.Points.Add(new LegacyPoint(rect.Data.x2, rect.Data.y1));
		}
		
		/// <summary>
		/// The ellipse is stored as the two opposite corners of its bounding data.
		/// </summary>
		private void GetEllipsePoints(MapInfo.Geometry.Ellipse ellipse)
		{
			this.TotalPoints = 2;
			this.Points.Add(new LegacyPoint(ellipse.Data.x1, ellipse.Data.y1));
			this.Points.Add(new LegacyPoint(ellipse.Data.x2, ellipse.Data.y2));
		}

		/// <summary>
		/// Starts from type Null with an empty LegacyStyle, and sets only the settings branch that
		/// matches the style's class. An unknown style leaves the type as Null, so the constructor
		/// reads no geometry.
		/// </summary>
		private void GetLegacyStyle(MapInfo.Styles.Style style, double size)
		{
			this.FeatureType = LegacyFeatureType.Null;
			this.StyleSettings = new LegacyStyle();
			if (style is MapInfo.Styles.SimpleLineStyle)
			{
				FeatureType = LegacyFeatureType.Line;
				MapInfo.Styles.SimpleLineStyle ls = style as MapInfo.Styles.SimpleLineStyle;
				this.StyleSettings.LineSettings = new LegacyStyleLine(ls);
			}
			else if (style is MapInfo.Styles.AreaStyle)
			{
				FeatureType = LegacyFeatureType.Region;
				MapInfo.Styles.AreaStyle rs = style as MapInfo.Styles.AreaStyle;
				this.StyleSettings.RegionSettings = new LegacyStyleRegion(rs);
			}
			else if (style is MapInfo.Styles.BasePointStyle)
			{
				FeatureType = LegacyFeatureType.Symbol;
				MapInfo.Styles.BasePointStyle ss = style as MapInfo.Styles.BasePointStyle;
				this.StyleSettings.SymbolSettings = new LegacyStyleSymbol(ss);
			}
			else if (style is MapInfo.Styles.TextStyle)
			{
				FeatureType = LegacyFeatureType.Text;
				MapInfo.Styles.TextStyle ts = style as MapInfo.Styles.TextStyle;
				this.StyleSettings.TextSettings = new LegacyStyleText(ts, size);
			}
		}

		/// <summary>
		/// Returns 0 for any geometry that is not LegacyText. For text, the FontSize column is
		/// parsed, and the result falls back to 10 when parsing fails or the lookup throws.
		/// </summary>
		private double GetTextSize(MapInfo.Data.Feature ftr)
		{
			double value = 0;
			
			if (ftr.Geometry is MapInfo.Geometry.LegacyText)
			{
				try
				{
					if (!double.TryParse(ftr["FontSize"].ToString(), out value))
						value = 10;
				}
				catch
				{
					value = 10;
				}
			}

			return value;
		}

		/// <summary>
		/// Prints nothing unless SettingsName is set, and writes Text only when it is non-empty.
		/// Only Points are listed, one per point, followed by the style.
		/// </summary>
		public void DebugSettings()
		{
			if (string.IsNullOrEmpty(SettingsName))
				return;
			
			Console.WriteLine("");
			Console.WriteLine(">>>>> Cosmetic Feature Settings <<<<<");
			Console.WriteLine(SettingsName);
			if (!string.IsNullOrEmpty(Text))
				Console.WriteLine("Text=" + Text);
			
			Console.WriteLine("FeatureType=" + FeatureType.ToString());
			Console.WriteLine("LineLength=" + LineLength.ToString());
			Console.WriteLine("StyleOverride=" + StyleOverride.ToString());
			Console.WriteLine("TotalPoints=" + TotalPoints.ToString());
			foreach(LegacyPoint point in this.Points)
			{
				point.DebugSettings();
			}
			
			if (this.StyleSettings != null)
				this.StyleSettings.DebugSettings();
		}

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }
	}
}

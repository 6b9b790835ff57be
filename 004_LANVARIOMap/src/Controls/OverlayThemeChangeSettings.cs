/*
 * Holds the options for a range-based overlay theme: how values are split into ranges, rounding,
 * and the colours, fill styles and interiors used for the ranges. Copy gives a copy that gets its
 * own interior arrays, and CompareTo reports whether two instances match on the simple options and
 * on each array that both sides hold.
 */
using System;
using System.Drawing;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{

	[Serializable()]
	public class OverlayThemeChangeSettings
    {
        public string DistributionMethod { get; set; }
        public string CustomMinValue { get; set; }
        public string CustomMaxValue { get; set; }
        public int NumRanges { get; set; }
        public bool AllowEmptyRanges { get; set; }
        public bool Rounding { get; set; }
        public decimal RoundBy { get; set; }
        public string SpreadBy { get; set; }
        public SimpleInterior[] DefaultOverlayInterior { get; set; }
        public Color[] DefaultColor { get; set; }
        public Color OtherColor { get; set; }
        public int[] DefaultOverlayFillStyle { get; set; }
        public int OtherFillStyle { get; set; }
        public SimpleInterior[] DefaultSixteenOverlayInterior { get; set; }
        public bool UserSettingOn { get; set; }

        /// <summary>
        /// Starts from a shallow MemberwiseClone, so DefaultColor and DefaultOverlayFillStyle stay
        /// shared with the original and an element written through the copy also shows in the
        /// source.
        /// </summary>
        public OverlayThemeChangeSettings Copy()
		{
			OverlayThemeChangeSettings newCopy = (OverlayThemeChangeSettings)this.MemberwiseClone();
			// Array Clone gives a new array of the same length, so swapping an element in the copy
			// leaves the original alone; a null array stays null.
			newCopy.DefaultOverlayInterior = (this.DefaultOverlayInterior != null) ? (SimpleInterior[])this.DefaultOverlayInterior.Clone() : null;
			newCopy.DefaultSixteenOverlayInterior = (this.DefaultSixteenOverlayInterior != null) ? (SimpleInterior[])this.DefaultSixteenOverlayInterior.Clone() : null;
			return (newCopy);
		}

		/// <summary>
		/// Reports equality rather than an ordering; settings must not be null, since its members
		/// are read at once.
		/// </summary>
		public bool CompareTo(OverlayThemeChangeSettings settings)
		{
			#region Simple types
			// String != compares by value in C#, so two null DistributionMethod values count as
			// equal.
			if((settings.DistributionMethod != this.DistributionMethod) ||
				(settings.NumRanges != this.NumRanges) ||
				(settings.AllowEmptyRanges != this.AllowEmptyRanges) ||
				(settings.Rounding != this.Rounding) ||
				(settings.RoundBy != this.RoundBy) ||
				(settings.SpreadBy != this.SpreadBy) ||
				(settings.OtherFillStyle != this.OtherFillStyle) ||
				(!settings.OtherColor.Equals(this.OtherColor)))
			{
				return(false);
			}
			#endregion
			#region Default Colors
			// Each array section runs only when both sides are non-null; if this.DefaultColor is
			// null and settings holds five colours, the section is skipped and the result can
			// still be true.
			if((settings.DefaultColor != null)&&(this.DefaultColor != null))
			{
				// Checking length first returns false and keeps the loop from indexing past the
				// shorter array.
				if(settings.DefaultColor.Length != this.DefaultColor.Length)
				{
					return(false);
				}
				for(int Counter = 0; Counter < settings.DefaultColor.Length; Counter++)
				{
					// Color.Equals also compares name and known-colour state, so Color.Red and
					// Color.FromArgb(255, 0, 0) differ here.
					if(!settings.DefaultColor[Counter].Equals(this.DefaultColor[Counter]))
					{
						return(false);
					}
				}
			}
			#endregion
			#region Default Interior
			if((settings.DefaultOverlayInterior != null)&&(this.DefaultOverlayInterior != null))
			{
				if(settings.DefaultOverlayInterior.Length != this.DefaultOverlayInterior.Length)
				{
					return(false);
				}
				for(int Counter = 0; Counter < settings.DefaultOverlayInterior.Length; Counter++)
				{
					if(!settings.DefaultOverlayInterior[Counter].Equals(this.DefaultOverlayInterior[Counter]))
					{
						return(false);
					}
				}
			}
			#endregion
			#region Default 16 Interior
			if((settings.DefaultSixteenOverlayInterior != null)&&(this.DefaultSixteenOverlayInterior != null))
			{
				if(settings.DefaultSixteenOverlayInterior.Length != this.DefaultSixteenOverlayInterior.Length)
				{
					return(false);
				}
				for(int Counter = 0; Counter < settings.DefaultSixteenOverlayInterior.Length; Counter++)
				{
					if(!settings.DefaultSixteenOverlayInterior[Counter].Equals(this.DefaultSixteenOverlayInterior[Counter]))
					{
						return(false);
					}
				}
			}
			#endregion
			#region Default Overlay Fill Style
			if((settings.DefaultOverlayFillStyle != null)&&(this.DefaultOverlayFillStyle != null))
			{
				if(settings.DefaultOverlayFillStyle.Length != this.DefaultOverlayFillStyle.Length)
				{
					return(false);
				}
				for(int Counter = 0; Counter < settings.DefaultOverlayFillStyle.Length; Counter++)
				{
					if(settings.DefaultOverlayFillStyle[Counter] != this.DefaultOverlayFillStyle[Counter])
					{
						return(false);
					}
				}
			}
			#endregion
			// Reached only when no check above has returned false.
			return(true);
		}
	}
}

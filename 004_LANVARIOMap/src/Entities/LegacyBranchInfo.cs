/*
 * Aggregates the branch-layer settings: coloring and labeling choices, range colors, filters, the
 * holding companies and institutions as LegacyBranchID lists, and nested LegacyLayer and
 * LegacyBranchData records. DebugSettings prints this object's own values to the console and then
 * calls DebugSettings on each child in turn. Each child prints only when its own SettingsName is
 * set, so the output holds just the named parts.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
    public class LegacyBranchInfo: IDisposable 
    {
        private bool disposed = false;

        /// <summary>
        /// A collection that contains a list of holding companies
        /// </summary>
        public List<LegacyBranchID> HoldingCompanies;

        /// <summary>
        /// A collection that contains a list of institutions
        /// </summary>
        public List<LegacyBranchID> Institutions;

        /// <summary>
        /// The layer settings
        /// </summary>
        public LegacyLayer LayerInfo;

        /// <summary>
        /// The branch data settings
        /// </summary>
        public LegacyBranchData BranchData;

        public string SettingsName { get ; set ; }

        public bool Graduated { get ; set ; }

        public bool ShowRestAsOneColor { get ; set ; }

        public LegacyOneColorType OneColorType { get ; set ; }

        public int ColorMethod { get ; set ; }

        public int ColorBy { get ; set ; }

        public int LabelBy { get ; set ; }

        public int RestColor { get ; set ; }

        public short MaxNoOfColor { get ; set ; }

        public string BranchDataSource { get ; set ; }

        public LegacyFilterType FilterIdType { get ; set ; }

        public string FilterIds { get ; set ; }

        public bool CustomBranchLayerInfo { get ; set ; }

        public bool CustomBranchDataInfo { get ; set ; }

        public List<int> RangeColors { get ; set ; }

        public int TotalHc { get ; set ; }

        public int TotalInst { get ; set ; }

        /// <summary>
        /// The three lists start empty, but LayerInfo and BranchData stay null until a caller
        /// assigns them.
        /// </summary>
        public LegacyBranchInfo()
		{
			RangeColors = new List<int>();
			HoldingCompanies = new List<LegacyBranchID>();
			Institutions = new List<LegacyBranchID>();
		}

		public void DebugSettings()
		{
			if (string.IsNullOrEmpty(SettingsName))
				return;
			
			Console.WriteLine("");
			Console.WriteLine(">>>>> BranchInfo Settings <<<<<");
			Console.WriteLine(SettingsName);
			Console.WriteLine("Graduated=" + Graduated.ToString());
			Console.WriteLine("ShowRestAsOneColor=" + ShowRestAsOneColor.ToString());
			Console.WriteLine("OneColorType=" + OneColorType.ToString());
			Console.WriteLine("ColorMethod=" + ColorMethod.ToString());
			Console.WriteLine("ColorBy=" + ColorBy.ToString());
			Console.WriteLine("LabelBy=" + LabelBy.ToString());
			Console.WriteLine("RestColor=" + RestColor.ToString());
			Console.WriteLine("MaxNoOfColor=" + MaxNoOfColor.ToString());
			Console.WriteLine("BranchDataSource=" + BranchDataSource);
			Console.WriteLine("FilterIdType=" + FilterIdType.ToString());
			Console.WriteLine("FilterIds=" + FilterIds);
			Console.WriteLine("CustomBranchLayerInfo=" + CustomBranchLayerInfo.ToString());
			Console.WriteLine("CustomBranchDataInfo=" + CustomBranchDataInfo.ToString());
			// Range colors are numbered from 1, so a list of two colors prints Range1Color and
			// Range2Color.
			if (RangeColors != null)
			{
				for (int i = 0; i < RangeColors.Count; i++)
				{
					Console.WriteLine("Range" + (i + 1).ToString() + "Color=" + RangeColors[i].ToString());
				}
			}
			
			// TotalHc and TotalInst are printed as stored and are not computed from the list
			// counts. The foreach loops need both lists to be non-null, which the constructor
			// ensures unless a caller replaces them.
			Console.WriteLine("TotalHc=" + TotalHc.ToString());
			foreach (LegacyBranchID branchId in this.HoldingCompanies)
			{
				branchId.DebugSettings();
			}
			Console.WriteLine("TotalInst=" + TotalInst.ToString());
			foreach (LegacyBranchID branchId in this.Institutions)
			{
				branchId.DebugSettings();
			}
			
			if (LayerInfo != null)
				LayerInfo.DebugSettings();
			
			if (BranchData != null)
				BranchData.DebugSettings();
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

/*
 * Carries the saved branch-mapping settings as a flat, [Serializable] bag of public get/set
 * properties with no logic of its own. Styles and colors are held directly in their serializable
 * types, BasePointStyleSerializable and ColorSerializable. Because of that, the object needs no
 * conversion members like those in the legend class. Id selections and deposit amounts are kept as
 * strings.
 */
using System;
using System.Collections.Generic;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Controls
{
    [Serializable]
    public class BranchMappingSettings
    {
        public string selectedInstitutes { get; set; }
        public string selectedHoldingCompanies { get; set; }
        #region Branch Locations
        public BasePointStyleSerializable defaultBranchPointStyle { get; set; }
        public BasePointStyleSerializable defaultBranchPointStyleToApply { get; set; }
        public Int16 DefaultBinCountBinCount { get; set; }
        public bool boolDisplayRest { get; set; }
        public bool showEntireDataTable { get; set; }
        public List<ColorSerializable> BMWColorDefaultList { get; set; }
        public List<ColorSerializable> BMWColor { get; set; }
        public BasePointStyleSerializable BMWDisplayRestBranchStyle { get; set; }
        public string colorByValue { get; set; }
        public string colorByBranchTextforLegend { get; set; }
        public string labelByValue { get; set; }
        /// <summary>
        /// Holds one BranchMappingColorPairs per key, giving the color for the individual-bank
        /// theme. Like every list and string here, it is null until assigned.
        /// </summary>
        public List<BranchMappingColorPairs> colorForBankIndividualTheme { get; set; }
        public Int16 defaultBranchPointCode { get; set; }
        public double defaultBranchPointSize { get; set; }
        public string databaseName { get; set; }
        public string tableName { get; set; }
        public string searchWhere { get; set; }
        public string bankTypeSelected { get; set; }
        public string branchDepositAmtOperator { get; set; }
        public string LeftAmount { get; set; }
        public string RightAmount { get; set; }
        public int getSelectedBranchLocation { get; set; }
        public string instituteType { get; set; }
        public string InstitutionsIds { get; set; }
        public string HoldingssIds { get; set; }
        public string parentPath { get; set; }
        /// <summary>
        /// Holds branch bank-type values as BranchColumnByValue entries. Nothing in this class
        /// fills the list or checks it.
        /// </summary>
        public List<BranchColumnByValue> branchBankType { get; set; }
        public bool showGraduatedSymbol { get; set; }
        public bool isSpecificInstAllChecked { get; set; }
        public string unselectedIds { get; set; }
        public string branchInstituteIds { get; set; }
        #endregion

    }
}

using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using LANVARIO.Map.Manager;
using LANVARIO.Map.View;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// First step of the branch mapping wizard: the branch data source, where the branches lie,
    /// their deposits and the institutions (or holding companies) whose branches are mapped. Next
    /// keeps the choices in ThemeManager, reads the matching institutions and hands them to the
    /// second step (BranchMappingWizardDisplayOption), which maps them. The choices are also kept
    /// in ThemeManager.branchPeerMappingFilters, from which the wizard shows them again.
    /// A data source is a row of the BranchMappingDataSource table with the columns
    /// DatabaseName, SourceTable and Description; an institution is a row of the
    /// BranchMappingInstitutionData table with the columns Id and Name.
    /// </summary>
    public partial class BranchMappingWizard : Form
    {
        /// <summary>
        /// The deposit operators in the order of the operator list (BranchDepositOperator 0 to 3).
        /// </summary>
        private static readonly string[] DepositOperators = { "all", "between", ">", "<" };

        public BranchMappingWizard()
        {
            InitializeComponent();
            this.ShowIcon = false;
            this.cmbDepositOperator.SelectedIndex = 0;
            this.cmbInstituteType.SelectedIndex = 0;
            this.treeInstitutions.ApplyButtonClicked += new ApplyClickDelegate(treeInstitutions_ApplyButtonClicked);
        }

        /// <summary>
        /// The census year of the map's data when the wizard was opened.
        /// </summary>
        public int CensusYear { get; set; }

        private string InstituteType
        {
            get { return this.cmbInstituteType.SelectedIndex == 1 ? "H" : "I"; }
        }

        private DataRow SelectedDataSource
        {
            get
            {
                DataRowView row = this.cmbDataSource.SelectedItem as DataRowView;
                return row == null ? null : row.Row;
            }
        }

        private RadioButton[] LocationButtons
        {
            get { return new RadioButton[] { this.rbAllBranches, this.rbAssessmentArea, this.rbCustomArea }; }
        }

        #region Public methods

        /// <summary>
        /// Lists the branch data sources.
        /// </summary>
        public void FillBranchMappingDataSource()
        {
            DataTable dataSources = SQLDBManager.Instance.BranchMappingDataSource(string.Empty, string.Empty, 0);
            this.cmbDataSource.DataSource = dataSources;
            if (dataSources != null)
            {
                this.cmbDataSource.DisplayMember = "Description";
            }
        }

        /// <summary>
        /// Selects the data source of that database and table, when it is listed.
        /// </summary>
        public void SetBranchMappingDataSourceSelectedIndex(string databaseName, string tableName)
        {
            for (int i = 0; i < this.cmbDataSource.Items.Count; i++)
            {
                DataRow row = ((DataRowView)this.cmbDataSource.Items[i]).Row;
                if (Convert.ToString(row["DatabaseName"]) == databaseName && Convert.ToString(row["SourceTable"]) == tableName)
                {
                    this.cmbDataSource.SelectedIndex = i;
                    return;
                }
            }
        }

        /// <summary>
        /// Chooses institutions ("I") or holding companies ("H"), all of them or specific ones.
        /// With reloadList the list of the data source's institutions of that kind is read
        /// again, with the ones ThemeManager keeps as selected checked; with showList it is
        /// shown.
        /// </summary>
        public void PopulateSpecificInstitutionData(string instituteType, bool allInstitutions, bool showList, bool reloadList)
        {
            this.cmbInstituteType.SelectedIndex = instituteType == "H" ? 1 : 0;
            this.rbAllInstitutions.Checked = allInstitutions;
            this.rbSpecificInstitutions.Checked = !allInstitutions;
            if (reloadList)
            {
                LoadInstitutions();
            }
            if (showList)
            {
                this.treeInstitutions.BringToFront();
                this.treeInstitutions.Show();
            }
        }

        /// <summary>
        /// Hides the institution list.
        /// </summary>
        public void HideTreeViewPopups()
        {
            this.treeInstitutions.Hide();
        }

        /// <summary>
        /// Puts the wizard back to its defaults: all branches, all deposits, all institutions,
        /// and with firstDataSource the first data source.
        /// </summary>
        public void DefaultSelection(bool firstDataSource)
        {
            this.rbAllBranches.Checked = true;
            this.cmbDepositOperator.SelectedIndex = 0;
            this.txtLeftAmount.Text = string.Empty;
            this.txtRightAmount.Text = string.Empty;
            this.cmbInstituteType.SelectedIndex = 0;
            this.rbAllInstitutions.Checked = true;
            this.treeInstitutions.TreeNodes = new TriStateTreeNode[0];
            HideTreeViewPopups();
            if (firstDataSource && this.cmbDataSource.Items.Count > 0)
            {
                this.cmbDataSource.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Keeps this step's choices in ThemeManager.branchPeerMappingFilters.
        /// </summary>
        public void SaveBranchPeerMappingWindow()
        {
            if (ThemeManager.Instance.branchPeerMappingFilters == null)
            {
                ThemeManager.Instance.branchPeerMappingFilters = new BranchMappingDataOnLegend();
            }
            BranchMappingDataOnLegend filters = ThemeManager.Instance.branchPeerMappingFilters;
            filters.DataSourceIndex = this.cmbDataSource.SelectedIndex;
            RadioButton location = LocationButtons.First(button => button.Checked);
            filters.BranchLocationTag = Convert.ToInt16(location.Tag);
            filters.BranchLocationText = location.Text;
            filters.BankTypeAll = string.IsNullOrEmpty(ThemeManager.Instance.bankTypeSelected);
            filters.BankTypes = ThemeManager.Instance.bankTypeSelected;
            filters.BranchDepositOperator = this.cmbDepositOperator.SelectedIndex;
            filters.BranchDepositAll = this.cmbDepositOperator.SelectedIndex == 0;
            filters.BranchDepositLeftAmount = this.txtLeftAmount.Text;
            filters.BranchDepositRightAmount = this.txtRightAmount.Text;
            filters.isEntireInstituteSelected = this.rbAllInstitutions.Checked;
            filters.isEntireHCSelected = this.rbAllInstitutions.Checked;
            filters.InstituteIds = ThemeManager.Instance.InstitutionsIds;
            filters.HoldingIds = ThemeManager.Instance.HoldingssIds;
        }

        /// <summary>
        /// Shows the wizard with the choices kept from its last use.
        /// </summary>
        public void LoadBranchPeer()
        {
            BranchMappingDataOnLegend filters = ThemeManager.Instance.branchPeerMappingFilters;
            if (filters != null)
            {
                if (filters.DataSourceIndex >= 0 && filters.DataSourceIndex < this.cmbDataSource.Items.Count)
                {
                    this.cmbDataSource.SelectedIndex = filters.DataSourceIndex;
                }
                foreach (RadioButton button in LocationButtons)
                {
                    button.Checked = Convert.ToInt16(button.Tag) == filters.BranchLocationTag;
                }
                this.cmbDepositOperator.SelectedIndex = filters.BranchDepositOperator;
                this.txtLeftAmount.Text = filters.BranchDepositLeftAmount;
                this.txtRightAmount.Text = filters.BranchDepositRightAmount;
                PopulateSpecificInstitutionData(ThemeManager.Instance.instituteType, filters.isEntireInstituteSelected, false, true);
            }
            HideTreeViewPopups();
            this.ShowDialog();
        }

        #endregion

        #region Private methods

        private void LoadInstitutions()
        {
            List<TriStateTreeNode> nodes = new List<TriStateTreeNode>();
            DataRow dataSource = SelectedDataSource;
            if (dataSource != null)
            {
                DataTable institutions = SQLDBManager.Instance.BranchMappingInstitutionData(Convert.ToString(dataSource["DatabaseName"]), Convert.ToString(dataSource["SourceTable"]),
                    ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, "all", string.Empty, string.Empty, 1, InstituteType,
                    0, string.Empty, string.Empty, ThemeManager.Instance.parentPath, 0, "Name");
                string[] selectedIds = (InstituteType == "H" ? ThemeManager.Instance.HoldingssIds : ThemeManager.Instance.InstitutionsIds).Split(',');
                if (institutions != null)
                {
                    foreach (DataRow row in institutions.Rows)
                    {
                        TriStateTreeNode node = new TriStateTreeNode(Convert.ToString(row["Name"]));
                        node.Name = Convert.ToString(row["Id"]);
                        node.Checked = selectedIds.Contains(node.Name);
                        nodes.Add(node);
                    }
                }
            }
            this.treeInstitutions.Title = this.cmbInstituteType.Text;
            this.treeInstitutions.TreeNodes = nodes.ToArray();
        }

        /// <summary>
        /// Keeps the choices of this step in ThemeManager, where the second step and the branch
        /// layer read them.
        /// </summary>
        private void KeepChoices()
        {
            DataRow dataSource = SelectedDataSource;
            ThemeManager.Instance.databaseName = Convert.ToString(dataSource["DatabaseName"]);
            ThemeManager.Instance.tableName = Convert.ToString(dataSource["SourceTable"]);
            ThemeManager.Instance.getSelectedBranchLocation = Convert.ToInt32(LocationButtons.First(button => button.Checked).Tag);
            ThemeManager.Instance.branchDepositAmtOperator = DepositOperators[this.cmbDepositOperator.SelectedIndex];
            ThemeManager.Instance.LeftAmount = this.txtLeftAmount.Text;
            ThemeManager.Instance.RightAmount = this.txtRightAmount.Text;
            ThemeManager.Instance.instituteType = InstituteType;
            ThemeManager.Instance.isSpecificInstAllChecked = this.rbAllInstitutions.Checked;
            ThemeManager.Instance.showEntireDataTable = this.rbAllInstitutions.Checked;
        }

        private void treeInstitutions_ApplyButtonClicked(object sender, ApplyEventArgs e)
        {
            string ids = string.Join(",", e.SelectedNodes.Select(node => node.Name));
            if (InstituteType == "H")
            {
                ThemeManager.Instance.HoldingssIds = ids;
                ThemeManager.Instance.selectedHoldingCompanies = ids;
            }
            else
            {
                ThemeManager.Instance.InstitutionsIds = ids;
                ThemeManager.Instance.selectedInstitutes = ids;
            }
            this.rbSpecificInstitutions.Checked = true;
            HideTreeViewPopups();
        }

        private void linkSelectInstitutions_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            PopulateSpecificInstitutionData(InstituteType, false, true, true);
        }

        private void cmbDataSource_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Another source has other institutions, so a specific choice starts again.
            this.rbAllInstitutions.Checked = true;
            HideTreeViewPopups();
        }

        private void cmbDepositOperator_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.txtLeftAmount.Enabled = this.cmbDepositOperator.SelectedIndex > 0;
            this.txtRightAmount.Enabled = this.cmbDepositOperator.SelectedIndex == 1;
        }

        /// <summary>
        /// Reads the institutions of the choices and goes on to the second step. The second
        /// step's Previous brings this step back; any other end of it hides this step.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                if (SelectedDataSource == null)
                {
                    MessageBox.Show("Please select a data source.");
                    return;
                }
                KeepChoices();
                bool all = ThemeManager.Instance.isSpecificInstAllChecked;
                DataTable institutions = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName,
                    ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator,
                    ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation,
                    ThemeManager.Instance.instituteType, 0, all ? string.Empty : ThemeManager.Instance.InstitutionsIds,
                    all ? string.Empty : ThemeManager.Instance.HoldingssIds, ThemeManager.Instance.parentPath, 0, ThemeManager.Instance.colorByValue);

                MapControl mapControl = ThemeManager.Instance.MapControl;
                if (mapControl.bmwStep2 == null)
                {
                    mapControl.bmwStep2 = new BranchMappingWizardDisplayOption();
                }
                mapControl.bmwStep2.FillSelectedInstitutions(institutions);
                if (ThemeManager.Instance.branchPeerMappingFilters != null)
                {
                    mapControl.bmwStep2.LoadLegendDataOnWindow();
                }
                mapControl.bmwStep2.ShowDialog(this);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            HideTreeViewPopups();
            this.Hide();
        }

        #endregion
    }
}

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using LANVARIO.Map.Manager;
using MapInfo.Geometry;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Styles;
using MapInfo.Windows.Dialogs;


namespace LANVARIO.Map.Controls
{
    public partial class BranchMappingWizardDisplayOption : Form
    {
        /// <summary>
        /// Symbol picker built on the first double-click of the symbol button and reused
        /// afterwards, so its trimmed layout (only the child whose text is Symbol kept,
        /// translucency slider hidden) is set up once per form.
        /// </summary>
        SymbolStyleDlg _symbolStyleDlg;
        /// <summary>
        /// Stays null until the first double-click of the symbol button sets it to
        /// _defaultSymbolStyle; nothing else assigns it, so every later open of the picker starts
        /// from ThemeManager.defaultBranchPointStyleToApply instead.
        /// </summary>
        BasePointStyle _currentSymbolStyle;
        /// <summary>
        /// Built in the constructor from ThemeManager's default point code and size; this same
        /// instance goes to the symbol button and to branchMappingSymbolStyle, while ThemeManager's
        /// stored defaults receive clones of it.
        /// </summary>
        BasePointStyle _defaultSymbolStyle;

        /// <summary>
        /// Colour picker shared by the Display Rest swatch and the grid's Display cells; whichever
        /// of ShowThemeStyleArea or dgSelectOption_CellDoubleClick runs first creates it, and both
        /// reuse it from then on.
        /// </summary>
        LANVARIOColorPanel _colorPanelDlg;
        /// <summary>
        /// Column whose value groups rows for colouring: normally colorByValue, but Name when
        /// Holding Companies is chosen (in FillSelectedInstitutions only when the table has no
        /// H_Name column).
        /// </summary>
        string _grouByColumnForColor = string.Empty;
        /// <summary>
        /// Comma-separated ids written by GetSelectedIds, H_Id values when colouring by H_Name and
        /// Id values otherwise; cmbColorby_SelectedIndexChanged passes it into its re-query.
        /// </summary>
        string _selectedInstituteIds = string.Empty;
        /// <summary>
        /// Base colour of each grid row, recorded by dgSelectOption_DataBindingComplete before any
        /// Display Rest override and indexed like dgSelectOption.Rows; CellClick and
        /// chkDisplayRest_CheckedChanged read it to give a re-ticked row its own colour back.
        /// </summary>
        Color[] _gridViewRowsColors;
        /// <summary>
        /// None means a close should also hide MapControl.pbw (see the FormClosing handler);
        /// btnPrevious_Click sets OK before closing so that window stays up, and
        /// FillSelectedInstitutions and btnFinish_Click set it back to None.
        /// </summary>
        DialogResult _dialogResult;
        /// <summary>
        /// Full table handed to FillSelectedInstitutions, kept because the grid shows at most 20 of
        /// its rows; btnFinish_Click uses its row count for the size limit and its Id column to
        /// collect ids that never reached the grid.
        /// </summary>
        DataTable _finalTableFromPrevWindow;

        /// <summary>
        /// Constructor
        /// </summary>
        public BranchMappingWizardDisplayOption()
        {
            InitializeComponent();
            this.ShowIcon = false;

            // The four parts are alpha, red, green and blue in the order Color.FromArgb takes
            // them; Convert.ToInt16 parses each one.
            string[] strArray = "255,0,255,0".Split(',');
            Color colorBranch = Color.FromArgb(Convert.ToInt16(strArray[0]), Convert.ToInt16(strArray[1]), Convert.ToInt16(strArray[2]), Convert.ToInt16(strArray[3]));

            //Set default Branch symbol
           _defaultSymbolStyle = new SimpleVectorPointStyle(ThemeManager.Instance.defaultBranchPointCode, colorBranch, ThemeManager.Instance.defaultBranchPointSize);

            // ThemeManager's styles are only seeded while still null, so a style already stored
            // there, for example by Reset, the symbol picker or LoadLegendDataOnWindow, is kept if
            // the form is built again; the clones keep them apart from _defaultSymbolStyle.
            if (ThemeManager.Instance.defaultBranchPointStyle == null)
            {
                ThemeManager.Instance.defaultBranchPointStyle = _defaultSymbolStyle.Clone() as SimpleVectorPointStyle;
            }
            if (ThemeManager.Instance.defaultBranchPointStyleToApply == null)
            {
                ThemeManager.Instance.defaultBranchPointStyleToApply = _defaultSymbolStyle.Clone() as SimpleVectorPointStyle;
            }
            
            // Both the button and branchMappingSymbolStyle hold the _defaultSymbolStyle instance
            // itself, not a copy.
            styleSampleBitmapButtonBranchSymbol.SymbolStyle = _defaultSymbolStyle;
            ThemeManager.Instance.branchMappingSymbolStyle = _defaultSymbolStyle;

            

            // Filled only while empty. Item order matters: SaveBranchPeerMappingWindow stores
            // SelectedIndex and LoadLegendDataOnWindow restores it, so reordering items changes
            // what a saved index means. VALUE is written to ThemeManager.colorByValue and compared
            // elsewhere with the literals Name, H_Name, Type and Default.
            if (cmbColorby.Items.Count <= 0)
            {
                List<COLORBY> colorByList = new List<COLORBY>();
                COLORBY colorBy = new COLORBY();

                //DISPLAY: To be Use on Combobox and Grid, VALUE: DatabaseTable ColumnName
                colorBy.DISPLAY = "Institution";
                colorBy.VALUE ="Name";
                colorByList.Add(colorBy);

                colorBy = new COLORBY();
                colorBy.DISPLAY = "Holding Companies";
                colorBy.VALUE = "H_Name";
                colorByList.Add(colorBy);

                colorBy = new COLORBY();
                colorBy.DISPLAY = "Bank Type";
                colorBy.VALUE = "Type";
                colorByList.Add(colorBy);

                colorBy = new COLORBY();
                colorBy.DISPLAY = "Default Color";
                // Default is not a data column; it switches row colouring to the single branch
                // symbol colour in DataBindingComplete, CellDoubleClick and btnFinish_Click.
                colorBy.VALUE = "Default";
                colorByList.Add(colorBy);
                
                // The handlers cast Items entries back to COLORBY, so the data source has to stay
                // a list of COLORBY with DISPLAY and VALUE as the display and value members.
                cmbColorby.DataSource = colorByList;
                cmbColorby.DisplayMember = "DISPLAY";
                cmbColorby.ValueMember = "VALUE";
            }

            // Label by reuses COLORBY; its VALUE reaches ThemeManager.labelByValue through
            // chlLabelBy_SelectedIndexChanged, and its columns differ from Color by (BranchName
            // and BanktypeText instead of Type and Default).
            if (chlLabelBy.Items.Count <= 0)
            {
                List<COLORBY> colorByList = new List<COLORBY>();
                COLORBY colorBy = new COLORBY();

                //DISPLAY: To be Use on Combobox and Grid, VALUE: DatabaseTable ColumnName
                colorBy.DISPLAY = "Branch";
                colorBy.VALUE = "BranchName";
                colorByList.Add(colorBy);

                colorBy = new COLORBY();
                colorBy.DISPLAY = "Institution";
                colorBy.VALUE = "Name";
                colorByList.Add(colorBy);

                colorBy = new COLORBY();
                colorBy.DISPLAY = "Holding Co.";
                colorBy.VALUE = "H_Name";
                colorByList.Add(colorBy);

                colorBy = new COLORBY();
                colorBy.DISPLAY = "Bank Type";
                colorBy.VALUE = "BanktypeText";
                colorByList.Add(colorBy);
                
                chlLabelBy.DataSource = colorByList;
                chlLabelBy.DisplayMember = "DISPLAY";
                chlLabelBy.ValueMember = "VALUE";
            }

            // A real change of selection here runs the wired SelectedIndexChanged handlers; for
            // Color by that means a database query and a grid refill.
            cmbColorby.SelectedIndex = 0;
            chlLabelBy.SelectedIndex = 0;

            // Legend text starts as the first item's text, matching index 0 chosen above;
            // cmbColorby_SelectedIndexChanged keeps it in step afterwards.
            ThemeManager.Instance.colorByBranchTextforLegend = ((COLORBY)cmbColorby.Items[0]).DISPLAY;

            // Set color for display rest branch which will apply to unChecked records
            string[] browseColumnsColor = "255,128,128,128".Split(',');
            // The length check makes sure all four ARGB parts exist before they are indexed.
            if (browseColumnsColor != null && browseColumnsColor.Length > 3)
            {
                lblDisplayRest.BackColor = Color.FromArgb(Convert.ToInt32(browseColumnsColor[0].Trim()), Convert.ToInt32(browseColumnsColor[1].Trim()), Convert.ToInt32(browseColumnsColor[2].Trim()), Convert.ToInt32(browseColumnsColor[3].Trim()));
            }
            // Only created when missing, so a rest colour already held by ThemeManager is kept; a
            // new one uses the current default point code and size with the swatch colour.
            if (ThemeManager.Instance.BMWDisplayRestBranchStyle == null)
            {
                ThemeManager.Instance.BMWDisplayRestBranchStyle = new SimpleVectorPointStyle(ThemeManager.Instance.defaultBranchPointCode, lblDisplayRest.BackColor, ThemeManager.Instance.defaultBranchPointSize);
            }
            


            // A close while _dialogResult is None also hides MapControl.pbw; btnPrevious_Click
            // sets OK before calling Close, so going back leaves that window visible.
            FormClosing += delegate(object sender, FormClosingEventArgs e)
            {
                if (_dialogResult == DialogResult.None )
                {
                    if (ThemeManager.Instance.MapControl.pbw != null)
                        ThemeManager.Instance.MapControl.pbw.Hide();
                    
                }
            };
        }

        /// <summary>
		/// Show previous step. 
		/// In this case Bank Peer Mapping Window will show. 
		/// And the current window will be hide.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
        private void btnPrevious_Click(object sender, EventArgs e)
        {
            // Stores this page's state into ThemeManager before going back, so the next grid
            // binding can leave the same rows unticked and the later steps see the item cap and
            // the Display Rest flag.
            try
            {
                if (txtMaxItems.Text == string.Empty)
                {
                    MessageBox.Show("Please enter 'Max # of Individual Item' ");
                    return;
                }

                //Remove unselected record from BranchMapping from temporary table 'ufa_rtm'
                ThemeManager.Instance.unselectedIds = string.Empty;
                // Each unticked row adds Size:Id with a trailing comma, e.g. Size 12 and Id 345
                // give 12:345,; dgSelectOption_DataBindingComplete later searches for exactly this
                // form to keep such rows unticked.
                foreach (DataGridViewRow row in dgSelectOption.Rows)
	    		{
		    		if (! Convert.ToBoolean(row.Cells[0].Value))
                    {
                        // Add Coma and convert gridview data to int
                        ThemeManager.Instance.unselectedIds = ThemeManager.Instance.unselectedIds + row.Cells["Size"].Value?.ToString()+ ":" +row.Cells["Id"].Value?.ToString()+ ",";
                    }
	    		}
                //Convert Integer string to integer
                ThemeManager.Instance.maxNoOfIndividualCountInBMW = Convert.ToInt16(txtMaxItems.Text);

                //Add or Remove 'Display Rest' In Query of Ok Button Event
                ThemeManager.Instance.boolDisplayRest = chkDisplayRest.Checked;



            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                //Close Current Window
                _dialogResult = DialogResult.OK;

                // The Form's DialogResult is what the caller that showed this window sees, while
                // _dialogResult is what the FormClosing handler checks; both are set before Close.
                this.DialogResult = DialogResult.OK;
                this.Close();
            }

            return;
        }

        /// <summary>
        /// Opens the symbol picker seeded with the current branch symbol and, on OK, makes the
        /// chosen symbol the one applied to branches and recolours the grid, which matters in
        /// Default mode where rows take the symbol's colour.
        /// </summary>
        private void styleSampleBitmapButtonBranchSymbol_DoubleClick(object sender, EventArgs e)
        {
            //Create instance of 'symbolstyle' dialog
            if (_symbolStyleDlg == null)
            {
                _symbolStyleDlg = new SymbolStyleDlg();
                _symbolStyleDlg.ShowIcon = false; 

                //Remove all controls except 'Symbol'
                for (int i = 0; i < _symbolStyleDlg.Controls[0].Controls[1].Controls.Count; i++)
                {
                    // Keeps only the child whose Text is Symbol inside Controls[0].Controls[1]; i
                    // steps back after a removal because the next child moves into slot i.
                    if (_symbolStyleDlg.Controls[0].Controls[1].Controls[i].Text != "Symbol")
                    {
                        _symbolStyleDlg.Controls[0].Controls[1].Controls.Remove(_symbolStyleDlg.Controls[0].Controls[1].Controls[i]);
                        i--;
                    }
                }

                // Looked up by name at any depth; if no control has that name nothing is hidden.
                Control symbolTranclucency = FindControl(_symbolStyleDlg, "trackBarValuePickerTranslucency");
                if (symbolTranclucency != null)
                {
                    symbolTranclucency.Visible = false;
                }
            }

            //Check Selected style exists
            if (_currentSymbolStyle == null)
            {
                // First open only: the applied style is reset to _defaultSymbolStyle and the
                // picker is given a clone of defaultBranchPointStyle rather than the stored
                // object.
                _currentSymbolStyle = _defaultSymbolStyle;

                //To set symbol in bitmap button
                styleSampleBitmapButtonBranchSymbol.SymbolStyle = _defaultSymbolStyle;
                ThemeManager.Instance.defaultBranchPointStyleToApply = _defaultSymbolStyle;

                //To set symbol in dialog
                _symbolStyleDlg.SymbolStyle = ThemeManager.Instance.defaultBranchPointStyle.Clone() as BasePointStyle;
            }
            else
            {
                // Later opens hand the picker defaultBranchPointStyleToApply itself, which
                // CellDoubleClick in Default mode, Reset or LoadLegendDataOnWindow may have
                // changed since.
                _symbolStyleDlg.SymbolStyle = ThemeManager.Instance.defaultBranchPointStyleToApply;
            }

            if (_symbolStyleDlg.ShowDialog() == DialogResult.OK)
            {
                //to set style in button and legend
                styleSampleBitmapButtonBranchSymbol.SymbolStyle = _symbolStyleDlg.SymbolStyle;

                // Stored as the style to apply; in Default mode dgSelectOption_DataBindingComplete
                // takes every row colour from this style's Color.
                ThemeManager.Instance.defaultBranchPointStyleToApply = _symbolStyleDlg.SymbolStyle;
                // Null sender: colours and _gridViewRowsColors are recomputed while the ticks stay
                // as they are.
                dgSelectOption_DataBindingComplete(null,null);

            }
        }

        /// <summary>
        /// The rest swatch can only be edited while Display Rest is ticked.
        /// </summary>
        private void lblDisplayRest_Click(object sender, EventArgs e)
        {
            if (chkDisplayRest.Checked)
            {
                ShowThemeStyleArea();
            }
        }

        /// <summary>
        /// Lets the user pick the colour for unticked rows. On OK the swatch,
        /// ThemeManager.BMWDisplayRestBranchStyle and the Display cell of every unticked row (value
        /// null or false) change; _gridViewRowsColors is left alone, so ticking a row again still
        /// restores its own colour.
        /// </summary>
        public void ShowThemeStyleArea()
        {
            //Create instance of color panel dialog
            if (_colorPanelDlg == null)
            {
                _colorPanelDlg = new LANVARIOColorPanel();


                Control symboldefaultTransclucency = FindControl(_colorPanelDlg, "trackBarValuePickerTranslucency");
                if (symboldefaultTransclucency != null)
                {
                    symboldefaultTransclucency.Visible = false;
                }

            }

            //to set color in dialog
            _colorPanelDlg.colorListBox1.SelectedColor = lblDisplayRest.BackColor;

            _colorPanelDlg.ShowDialog();

            if (_colorPanelDlg.DialogResult == DialogResult.OK)
            {
                //to set color in panel and legend
                lblDisplayRest.BackColor = _colorPanelDlg.colorListBox1.SelectedColor;
                ThemeManager.Instance.BMWDisplayRestBranchStyle.Color = _colorPanelDlg.colorListBox1.SelectedColor;
                // Rows whose tick value was never set count as unticked here, the same rule as
                // dgSelectOption_DataBindingComplete leaves for rows listed in unselectedIds.
                for (int row = 0; row < dgSelectOption.Rows.Count; row++)
                {
                    if(dgSelectOption.Rows[row].Cells[0].Value == null || (dgSelectOption.Rows[row].Cells[0].Value != null && !Convert.ToBoolean(dgSelectOption.Rows[row].Cells[0].Value)))
                    {
                        dgSelectOption.Rows[row].Cells["Display"].Style.BackColor = lblDisplayRest.BackColor;
                    }
                }

            }
        }

        /// <summary>
        /// Fill grid fith list of banks
        /// </summary>
        /// <param name="branchMappingTable">table of selected banks</param>
        public void FillSelectedInstitutions(DataTable branchMappingTable)
        {
            // Shows the first 20 rows of branchMappingTable, gives each distinct group value a
            // colour from ThemeManager.BMWColorList, drops columns the grid doesn't use and
            // arranges column order and visibility; binding the grid raises DataBindingComplete,
            // which ticks rows and paints the Display column.
            try
            {
                _finalTableFromPrevWindow = branchMappingTable;

                DataTable tempGridTable = null;
                // The colour dictionary is replaced before the null check, so a null table leaves
                // it empty and the grid unchanged.
                ThemeManager.Instance.colorForBankIndividualTheme = new Dictionary<string, Color>();

                if (branchMappingTable == null)
                    return;

                // Clone copies the columns but no rows, so rows can be imported one at a time
                // below.
                tempGridTable = branchMappingTable.Clone();
                int count = 0;

                // An empty colour-by value is treated as Name, the first Color by choice.
                if (ThemeManager.Instance.colorByValue == string.Empty)
                    ThemeManager.Instance.colorByValue = "Name";

                // With Holding Companies chosen, grouping falls back to Name when the table has no
                // H_Name column; otherwise it uses colorByValue.
                if (((COLORBY)cmbColorby.Items[cmbColorby.SelectedIndex]).DISPLAY.ToUpper().Contains("HOLDING"))
                {
                    if (!branchMappingTable.Columns.Contains("H_Name"))
                        _grouByColumnForColor = "Name";
                    else
                        _grouByColumnForColor = ThemeManager.Instance.colorByValue;
                }
                else
                    _grouByColumnForColor = ThemeManager.Instance.colorByValue;

                // Counts the distinct group values met so far and is the index of the next
                // BMWColorList colour.
                int threadcounter = 0;
                foreach (DataRow dr in branchMappingTable.Rows)
                {
                    ThemeManager.Instance.MapControl.WaitForResponse();
                    // At most 20 rows are imported; anything beyond stays only in
                    // _finalTableFromPrevWindow.
                    if (count == 20)
                        break;
                    tempGridTable.ImportRow(dr);

                    // Each new trimmed group value takes the next BMWColorList colour in
                    // first-seen order, e.g. group values A, B, A give A colour 0 and B colour 1;
                    // repeated values add nothing, and Default mode adds no entries at all.
                    if (ThemeManager.Instance.colorByValue != "Default" && !ThemeManager.Instance.colorForBankIndividualTheme.ContainsKey(dr[_grouByColumnForColor].ToString().Trim()))
                    {
                        ThemeManager.Instance.colorForBankIndividualTheme.Add(dr[_grouByColumnForColor].ToString().Trim(), ThemeManager.Instance.BMWColorList[threadcounter]);
                        threadcounter++;
                    }

                    count++;
                }

                // Only the columns named below stay, compared in upper case so their spelling case
                // doesn't matter; every other column is removed before binding.
                if (tempGridTable != null)
                {
                    int colCount = tempGridTable.Columns.Count;
                    for (int i = 0; i < colCount; i++)
                    {
                        DataColumn col = tempGridTable.Columns[i];

                        if ((col.ColumnName.ToUpper() != "SIZE") && (col.ColumnName.ToUpper() != "BRANCH_COUNT") && (col.ColumnName.ToUpper() != "ID")
                            && (col.ColumnName.ToUpper() != "NAME") && (col.ColumnName.ToUpper() != "DISPLAY") && (col.ColumnName.ToUpper() != "H_NAME")
                            && (col.ColumnName.ToUpper() != "TYPE") && (col.ColumnName.ToUpper() != "H_ID") && (col.ColumnName.ToUpper() != "CHKSELECT"))
                        {
                            tempGridTable.Columns.Remove(col);
                            // Removing a column shifts the later ones down, so both i and the
                            // bound step back to visit the column that moved into slot i.
                            i--; colCount--;
                        }
                    }
                }

                //Keep GridView Populate with selected institiution
                dgSelectOption.DataSource = tempGridTable;
                

                //Format Datagridview Branch(#), Id
                if (dgSelectOption.Columns.Contains("Branch_Count"))
                {
                    dgSelectOption.Columns["Branch_Count"].HeaderText = "Branch(#)";
                    dgSelectOption.Columns["Branch_Count"].SortMode = DataGridViewColumnSortMode.NotSortable;
                }
                if (dgSelectOption.Columns.Contains("Id"))
                {
                    dgSelectOption.Columns["Id"].SortMode = DataGridViewColumnSortMode.NotSortable;
                }
                if (dgSelectOption.Columns.Contains("Name"))
                {
                    dgSelectOption.Columns["Name"].SortMode = DataGridViewColumnSortMode.NotSortable;
                }

                //Prevent to show colums which are not required in gridview
                if (dgSelectOption.Columns.Contains("H_Id"))
                    dgSelectOption.Columns["H_Id"].Visible = false;
                if (dgSelectOption.Columns.Contains("H_Name"))
                    dgSelectOption.Columns["H_Name"].Visible = false;
                if (dgSelectOption.Columns.Contains("Type1"))
                    dgSelectOption.Columns["Type1"].Visible = false;

                //Format Datagridview 'Size' Column
                if (dgSelectOption.Columns.Contains("Size"))
                {
                    dgSelectOption.Columns["Size"].HeaderText = "Size";
                    // Size is moved right after the tick column and shown with no decimals, e.g.
                    // 12.6 appears as 13.
                    dgSelectOption.Columns["Size"].DisplayIndex = 1;
                    dgSelectOption.Columns["Size"].SortMode = DataGridViewColumnSortMode.NotSortable;
                    dgSelectOption.Columns["Size"].DefaultCellStyle.SelectionBackColor = Color.White;
                    dgSelectOption.Columns["Size"].DefaultCellStyle.SelectionForeColor = Color.Black;

                    // Format Decimal Places
                    dgSelectOption.Columns["Size"].DefaultCellStyle.Format = String.Format("#0");
                }


                // Should not show Type column if colorByValue is Name,s
                if (ThemeManager.Instance.colorByValue == "Name" && dgSelectOption.Columns.Contains("Type"))
                {
                    // Type is hidden only when colouring by Name; every other mode shows it.
                    dgSelectOption.Columns["Type"].Visible = false;
                }
                else if (ThemeManager.Instance.colorByValue != "Name" && dgSelectOption.Columns.Contains("Type"))
                {
                    dgSelectOption.Columns["Type"].Visible = true;
                }


                //To sort grid view
                if (ThemeManager.Instance.colorByValue == "Type")
                {
                    // Sorting by Type puts rows of the same type next to each other, and
                    // DataBindingComplete numbers type colours in this grid order.
                    DataGridViewColumn Dgvc = dgSelectOption.Columns["Type"];
                    dgSelectOption.Sort(Dgvc, ListSortDirection.Ascending);
                }

                //to Display 'Display' Column as a last column in grid if color column exists
                if (dgSelectOption.Columns.Contains("Display"))
                {
                    // Display is placed last first, then Type at the slot before it, so the two
                    // end up as the final pair in that order.
                    dgSelectOption.Columns["Display"].DisplayIndex = dgSelectOption.Columns.Count - 1;
                }

                //to Display 'Type' Column as a second last column in grid if color column exists
                if (dgSelectOption.Columns.Contains("Type"))
                {
                    dgSelectOption.Columns["Type"].DisplayIndex = dgSelectOption.Columns.Count-2;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Back to None, so a later close of this window also hides MapControl.pbw.
                _dialogResult = DialogResult.None;
            }
        }

        /// <summary>
        /// Check the grid rows which are not in the unselected ids
        /// and apply the display colors to the grid rows
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgSelectOption_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            // Runs from the grid's binding event (non-null sender) and is also called directly
            // with null arguments by the symbol picker, CellDoubleClick and Reset, which only want
            // colours recomputed.
            try
            {
                if (sender != null)
                {

                    // With no stored unticked ids every row is ticked; otherwise a row is ticked
                    // unless its Size:Id, key is in the list, and listed rows keep a null value
                    // that the rest of the form treats as unticked.
                    if(ThemeManager.Instance.unselectedIds == string.Empty)
                    {
                        foreach (var row in dgSelectOption.Rows)
	    		        {
                            ((DataGridViewRow)row).Cells[0].Value = true;
	    		        }
                    }
                    else
                    {
                        foreach (DataGridViewRow row in dgSelectOption.Rows)
                        {
                            if (!ThemeManager.Instance.unselectedIds.Contains(row.Cells["Size"].Value.ToString() + ":" + row.Cells["Id"].Value.ToString() + ","))
                            {
                                row.Cells[0].Value = true;
                            }
                        }
                    }

                    
                }

                // Numbers distinct types met in this pass, starting at -1 so the first type gets
                // BMWColorList[0].
                int colorCouter = -1;

                //Create instance
                List<string> tempClrByCol = new List<string>();
                _gridViewRowsColors = new Color[dgSelectOption.Rows.Count]; // Contain colors of grid

                for (int i = 0; i < dgSelectOption.Rows.Count; i++)
                {
                    //If Grid Row value is already exists in the collection 'colorForBankIndividualTheme'
                    if (ThemeManager.Instance.colorForBankIndividualTheme != null && ThemeManager.Instance.colorForBankIndividualTheme.Count > 0)
                    {
                        // Type mode with a known type: the first row of each type in grid order
                        // takes the next BMWColorList colour and rewrites the dictionary entry,
                        // later rows of that type reuse it; e.g. types X, X, Y in row order give X
                        // colour 0 and Y colour 1.
                        if (ThemeManager.Instance.colorByValue == "Type" && ThemeManager.Instance.colorForBankIndividualTheme.ContainsKey(dgSelectOption.Rows[i].Cells[_grouByColumnForColor].Value.ToString().Trim()))
                        {
                            if (!tempClrByCol.Contains(dgSelectOption.Rows[i].Cells[_grouByColumnForColor].Value.ToString().Trim()))
                            {
                                colorCouter++;
                                tempClrByCol.Add(dgSelectOption.Rows[i].Cells[_grouByColumnForColor].Value.ToString().Trim());
                                ThemeManager.Instance.colorForBankIndividualTheme.Remove(dgSelectOption.Rows[i].Cells[_grouByColumnForColor].Value.ToString().Trim());
                                ThemeManager.Instance.colorForBankIndividualTheme.Add(dgSelectOption.Rows[i].Cells[_grouByColumnForColor].Value.ToString().Trim(), ThemeManager.Instance.BMWColorList[colorCouter]);

                                dgSelectOption.Rows[i].Cells["Display"].Style.BackColor = ThemeManager.Instance.BMWColorList[colorCouter];
                            }
                            else
                            {
                                dgSelectOption.Rows[i].Cells["Display"].Style.BackColor = ThemeManager.Instance.colorForBankIndividualTheme[dgSelectOption.Rows[i].Cells[_grouByColumnForColor].Value.ToString().Trim()];
                            }
                        }
                        else if (ThemeManager.Instance.colorByValue != "Default")
                        {
                            // Other non-Default modes colour by row position, row i getting
                            // BMWColorList[i], the same slot CellDoubleClick overwrites when that
                            // row is recoloured.
                            dgSelectOption.Rows[i].Cells["Display"].Style.BackColor = ThemeManager.Instance.BMWColorList[i];
                        }
                        else
                        {
                            // Default mode gives every row the applied branch symbol's colour.
                            dgSelectOption.Rows[i].Cells["Display"].Style.BackColor = ThemeManager.Instance.defaultBranchPointStyleToApply.Color;
                        }
                    }
                    else if (ThemeManager.Instance.colorByValue == "Default")
                    {
                        // With an empty dictionary only Default mode assigns a colour; other modes
                        // leave the cell's current colour.
                        dgSelectOption.Rows[i].Cells["Display"].Style.BackColor = ThemeManager.Instance.defaultBranchPointStyleToApply.Color;
                    }

                    // Saved before the Display Rest override below, so this array keeps each row's
                    // own colour.
                    _gridViewRowsColors[i] = dgSelectOption.Rows[i].Cells["Display"].Style.BackColor;

                    // While Display Rest is ticked, unticked rows show the rest colour.
                    if (chkDisplayRest.Checked && dgSelectOption.Rows[i].Cells[0] != null && !Convert.ToBoolean(dgSelectOption.Rows[i].Cells[0].Value))
                    {
                        dgSelectOption.Rows[i].Cells["Display"].Style.BackColor = lblDisplayRest.BackColor;
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// On Color By column selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cmbColorby_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Clearing the stored unticked ids makes the refilled grid start with every row
            // ticked.
            ThemeManager.Instance.unselectedIds = string.Empty;
            //Disable This form
            this.ControlBox = false;
            this.Enabled = false;

            ThemeManager.Instance.MapControl.WaitForResponse();
            progressBarBranch.Visible = true;
            // These pauses run on the UI thread while the form is disabled and step the progress
            // bar through 40, 80 and 100.
            Thread.Sleep(1000);
            progressBarBranch.Value = 40;

            // colorByValue has to be updated before GetSelectedIds and the queries below, which
            // both read it.
            ThemeManager.Instance.colorByValue = ((COLORBY)cmbColorby.Items[cmbColorby.SelectedIndex]).VALUE;
            ThemeManager.Instance.colorByBranchTextforLegend = ((COLORBY)cmbColorby.Items[cmbColorby.SelectedIndex]).DISPLAY;

            //get selected all check true or inst or holding
            string newInstituteType = string.Empty;
            if (((COLORBY)cmbColorby.Items[cmbColorby.SelectedIndex]).DISPLAY.ToUpper().Contains("HOLDING"))
                newInstituteType = "H";
            else
                newInstituteType = "I";

            Thread.Sleep(500);
            progressBarBranch.Value = 80;

            //Fetch data from GetSelectedInstituteIds
            GetSelectedIds();

            DataTable tempGridTable = null;
            // Three query forms: with isSpecificInstAllChecked no id list is passed, colouring by
            // H_Name passes the ids from GetSelectedIds as the second id argument, and any other
            // choice passes them as the first.
            if (ThemeManager.Instance.isSpecificInstAllChecked) //Matches with Top 200 Deposit Grid
            {
                //Get records count for grid and records with graduated symbol's value A
                tempGridTable = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, newInstituteType, 0, string.Empty, string.Empty, ThemeManager.Instance.parentPath, 0,ThemeManager.Instance.colorByValue);
                
            }
            else if (ThemeManager.Instance.colorByValue == "H_Name")
            {
                // Get Top 20 deposit records from Get records count for grid and records with graduated symbol's value B
                tempGridTable = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, newInstituteType, 0, string.Empty, _selectedInstituteIds, ThemeManager.Instance.parentPath, 0, ThemeManager.Instance.colorByValue);
                
            }
            else
            {
                // Get Top 20 deposit records from Get records count for grid and records with graduated symbol's value c
                tempGridTable = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, newInstituteType, 0, _selectedInstituteIds, string.Empty, ThemeManager.Instance.parentPath, 0, ThemeManager.Instance.colorByValue);
                
            }

            //Now fill grid
            FillSelectedInstitutions(tempGridTable);

            Thread.Sleep(500);
            progressBarBranch.Value = 100;

            ThemeManager.Instance.MapControl.WaitForResponse();
            progressBarBranch.Visible = false;

            //Enable This form
            this.ControlBox = true;
            this.Enabled = true;

            this.ControlBox = true;
            this.Enabled = true;
        }

        /// <summary>
        /// On click of GridView 'Display' Color Column
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgSelectOption_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // Recolours one row from the colour picker when its Display cell is double-clicked,
            // and writes the new colour where DataBindingComplete will find it again, so the
            // change survives later recolouring.
            try
            {
                // While Display Rest is ticked, unticked rows show the rest colour and can't be
                // recoloured here.
                if(chkDisplayRest.Checked)
                {
                    if (dgSelectOption.Rows[e.RowIndex].Cells[0].Value == null || (dgSelectOption.Rows[e.RowIndex].Cells[0].Value != null && !Convert.ToBoolean(dgSelectOption.Rows[e.RowIndex].Cells[0].Value)))
                    {
                        return;
                    }
                }
               
                // Only Display cells of data rows, not the header row (index -1), open the picker.
                if (((DataGridView)sender).Columns[e.ColumnIndex].Name.ToUpper() == "DISPLAY" && e.RowIndex != -1)
                {
                    //Create instance of color panel dialog
                    if (_colorPanelDlg == null)
                    {
                        _colorPanelDlg = new LANVARIOColorPanel();

                        Control symbol = FindControl(_colorPanelDlg, "trackBarValuePickerTranslucency");
                        if (symbol != null)
                        {
                            symbol.Visible = false;
                        }
                    }

                    //to set color in dialog
                    _colorPanelDlg.colorListBox1.SelectedColor = dgSelectOption.Rows[e.RowIndex].Cells["Display"].Style.BackColor;

                    _colorPanelDlg.ShowDialog();

                    if (_colorPanelDlg.DialogResult == DialogResult.OK)
                    {
                        // Same grouping rule as btnFinish_Click: Name for Holding Companies,
                        // colorByValue otherwise.
                        if (((COLORBY)cmbColorby.Items[cmbColorby.SelectedIndex]).DISPLAY.ToUpper().Contains("HOLDING"))
                            _grouByColumnForColor = "Name";
                        else
                            _grouByColumnForColor = ThemeManager.Instance.colorByValue;

                        //to set color in grid and legend
                        dgSelectOption.Rows[e.RowIndex].Cells["Display"].Style.BackColor = _colorPanelDlg.colorListBox1.SelectedColor;

                        //Change color in Global collection
                        if (ThemeManager.Instance.colorByValue == "Type")
                        {
                            string groupbyColorName = dgSelectOption.Rows[e.RowIndex].Cells[_grouByColumnForColor].Value.ToString().Trim();

                            if (ThemeManager.Instance.colorForBankIndividualTheme.ContainsKey(groupbyColorName.Trim()))
                            {
                                //Change equivalent color in BMWColorList
                                Color ex = ThemeManager.Instance.colorForBankIndividualTheme[groupbyColorName];
                                // Because DataBindingComplete reassigns type colours from
                                // BMWColorList, the first entry equal to the type's old colour is
                                // overwritten with the new one; the dictionary entry for the type
                                // is then replaced as well.
                                if (ThemeManager.Instance.BMWColorList.Contains(ex))
                                {
                                    ThemeManager.Instance.BMWColorList[ThemeManager.Instance.BMWColorList.IndexOf(ex)] = _colorPanelDlg.colorListBox1.SelectedColor;
                                }

                                ThemeManager.Instance.colorForBankIndividualTheme.Remove(groupbyColorName.Trim());
                                ThemeManager.Instance.colorForBankIndividualTheme.Add(groupbyColorName.Trim(), _colorPanelDlg.colorListBox1.SelectedColor);
                            }
                        }
                        else if (ThemeManager.Instance.colorByValue != "Default")
                        {
                            // Other non-Default modes overwrite the BMWColorList slot with the
                            // row's index, matching how DataBindingComplete colours those rows by
                            // position.
                            ThemeManager.Instance.BMWColorList[e.RowIndex] = _colorPanelDlg.colorListBox1.SelectedColor;
                        }
                        else//Color By Column is Default
                        {
                            // Default mode puts the colour into the applied symbol, so the symbol
                            // button and, when it holds a simple vector style, the symbol picker
                            // show it too.
                            ThemeManager.Instance.defaultBranchPointStyleToApply.Color = _colorPanelDlg.colorListBox1.SelectedColor;
                            styleSampleBitmapButtonBranchSymbol.SymbolStyle = ThemeManager.Instance.defaultBranchPointStyleToApply;

                            if (_symbolStyleDlg != null && _symbolStyleDlg.SymbolStyle is SimpleVectorPointStyle)
                            {
                                _symbolStyleDlg.SymbolStyle = ThemeManager.Instance.defaultBranchPointStyleToApply;
                            }
                        }
                        SendKeys.SendWait("{TAB}");

                        // Null sender: colours and _gridViewRowsColors are recomputed from the
                        // updated lists without changing ticks.
                        dgSelectOption_DataBindingComplete(null,null);
                        
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// The tick column is read-only, so a click in column 0 flips the value in code: unticking
        /// shows the rest colour when Display Rest is on, ticking brings back the colour saved in
        /// _gridViewRowsColors.
        /// </summary>
        private void dgSelectOption_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                if (e.ColumnIndex == 0)
                {
                    // Commits any pending edit before the current cell's value is read.
                    dgSelectOption.EndEdit();
                    bool cellValue = Convert.ToBoolean(dgSelectOption.CurrentCell.Value);

                    // The Display column is found by name, so its position doesn't matter; the as
                    // cast gives null for a cell that isn't a text box cell, and then no colour is
                    // touched.
                    int displayColumnIndex = dgSelectOption.Columns.IndexOf(dgSelectOption.Columns["display"]);
                    DataGridViewTextBoxCell DisplayColumnCell = dgSelectOption[displayColumnIndex, e.RowIndex] as DataGridViewTextBoxCell;

                    if (cellValue)
                    {
                        dgSelectOption.Rows[e.RowIndex].Cells[0].Value = false;

                        if (chkDisplayRest.Checked && DisplayColumnCell != null)
                        {
                            DisplayColumnCell.Style.BackColor = lblDisplayRest.BackColor;
                        }
                    }
                    else
                    {
                        dgSelectOption.Rows[e.RowIndex].Cells[0].Value = true;
                        // The length check skips restoring when the saved colours come from a
                        // binding with fewer rows.
                        if (DisplayColumnCell != null && _gridViewRowsColors != null && _gridViewRowsColors.Length > e.RowIndex)
                        {
                            DisplayColumnCell.Style.BackColor = _gridViewRowsColors[e.RowIndex];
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
        /// Reset Grid while click on Reset Button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnReset_Click(object sender, EventArgs e)
        {
            // Puts symbol, item cap, Color by and Label by, Graduated Symbol, Display Rest,
            // palette and rest colour back to their defaults, then ticks every row.
            try
            {
                //Reset Symbol
                ThemeManager.Instance.defaultBranchPointStyleToApply = ThemeManager.Instance.defaultBranchPointStyle.Clone() as SimpleVectorPointStyle;
                // The applied style is a clone, so later changes to it leave
                // defaultBranchPointStyle intact as the source for the next reset.
                styleSampleBitmapButtonBranchSymbol.SymbolStyle = ThemeManager.Instance.defaultBranchPointStyleToApply;
                if (_symbolStyleDlg != null)
                    _symbolStyleDlg.SymbolStyle = ThemeManager.Instance.defaultBranchPointStyleToApply;
                

                //Reset Maximum safechecking
                txtMaxItems.Text = "10";

                //Color By COlumn - To keep in Display and color by value to keep color by column
                if(cmbColorby.Items.Count >0)
                    cmbColorby.SelectedIndex = 0;

                //Label By COlumn
                if (chlLabelBy.Items.Count > 0)
                    chlLabelBy.SelectedIndex = 0;
                
                
                //Check 'Grduated SYmbol' Options
                chkGraduatedSymbol.Checked = true;
                
                // Remove entry for 'DisplayRest'
                chkDisplayRest.Checked = false;

                //Reset Colors Array  - This should be placed after chkDisplayRest becomes false otherwise disply rest will keep getting old array value
                Color[] copyArrayColor = new Color[20];
                // BMWDefaultColorList is copied into a 20-slot array and written back slot by slot
                // into BMWColorList, undoing the row and type overrides made in CellDoubleClick.
                ThemeManager.Instance.BMWDefaultColorList.CopyTo(copyArrayColor);

                for (int i = 0; i < copyArrayColor.Length; i++)
                {
                    //Set default colors on Combo row selection
                    ThemeManager.Instance.BMWColorList[i] = copyArrayColor[i]; 
                }
                // Null sender: rows are recoloured from the restored palette while ticks stay; all
                // rows are ticked at the end instead.
                dgSelectOption_DataBindingComplete(null, null);


                // Set color for display rest which will apply to unChecked records
                string[] browseColumnsColor = "255,128,128,128".Split(',');
                if (browseColumnsColor != null && browseColumnsColor.Length > 3)
                {
                    lblDisplayRest.BackColor = Color.FromArgb(Convert.ToInt32(browseColumnsColor[0]), Convert.ToInt32(browseColumnsColor[1]), Convert.ToInt32(browseColumnsColor[2]), Convert.ToInt32(browseColumnsColor[3]));
                }

                //Set Default symbol size
                ThemeManager.Instance.defaultBranchPointCode = ConstantHelper.DEFAULTBRANCHPOINTCODE;
                // Code and size are reset before BMWDisplayRestBranchStyle is rebuilt, so the new
                // rest style uses the default values.
                ThemeManager.Instance.defaultBranchPointSize = ConstantHelper.DEFAULTBRANCHPOINTSIZE;
                //Direct creation of object because global varaible has been reset from property 'ThemeManager.Instance.defaultBranchPointCode'
                ThemeManager.Instance.BMWDisplayRestBranchStyle = new SimpleVectorPointStyle(ThemeManager.Instance.defaultBranchPointCode, lblDisplayRest.BackColor, ThemeManager.Instance.defaultBranchPointSize);


                //Set Checked All data after reset
                foreach (var row in dgSelectOption.Rows)
                {
                    ((DataGridViewRow)row).Cells[0].Value = true;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Find Control By Name Inside Container
        /// </summary>
        /// <param name="container"></param>
        /// <param name="key"></param>
        /// <returns></returns>
        public Control FindControl(Control container, string key)
        {
            // Searches child controls at every depth and returns the first match, or null when
            // none has that name.
            var found = container.Controls.Find(key, true);
            if (found.Count() > 0)
                return found[0];
            else
                return null;


        }

        /// <summary>
        /// Only digits and backspace get through; tab is refused explicitly. Once the box already
        /// holds two digits worth more than 20, further keys are refused, while backspace still
        /// works.
        /// </summary>
        private void txtMaxItems_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!Char.IsDigit(e.KeyChar))
            {
                e.Handled = true;
            }

            // allow the backspace
            if (e.KeyChar == Convert.ToChar(8))
            {
                e.Handled = false;
                return;
            }

            // Disallow the tab key.
            if (e.KeyChar == Convert.ToChar(9))
            {
                e.Handled = true;
                return;
            }

            if (txtMaxItems.Text != string.Empty)
            {
                if (txtMaxItems.Text.Length == 2 && Convert.ToInt16(txtMaxItems.Text) > 20)
                {
                    e.Handled = true;
                }
            }

        }

        /// <summary>
        /// Checks the whole value after each key: 0 or more than 20 shows the range message and
        /// puts 10 back. Typing 2 then 5 passes KeyPress key by key, and KeyUp after 25 resets the
        /// box to 10.
        /// </summary>
        private void txtMaxItems_KeyUp(object sender, KeyEventArgs e)
        {
            if (txtMaxItems.Text != string.Empty)
            {
                if (Convert.ToInt16(txtMaxItems.Text) > 20 || Convert.ToInt16(txtMaxItems.Text)==0)
                {
                    MessageBox.Show("Maximum # of Individual Item Range is (1-20).");
                    txtMaxItems.Text = "10";
                    return;
                }
            }
        }
        #region OK Button Event
        /// <summary>
        /// Turns the ticked rows into the colour dictionary and id lists, queries branch data,
        /// builds the branch layer through ThemeManager.CreateBranchLayer, stores both wizard
        /// pages' settings and closes; the form stays disabled until finally enables it again.
        /// </summary>
        private void btnFinish_Click(object sender, EventArgs e)
        {
            try
            {
                ThemeManager.Instance.boolDisplayRest = chkDisplayRest.Checked;
                // Display Rest maps every row of the previous step's table, so it is refused when
                // that table has more rows than BRANCHMAPPINGDATALIMITVALUE; returning here still
                // runs finally.
                if (_finalTableFromPrevWindow.Rows.Count > ConstantHelper.BRANCHMAPPINGDATALIMITVALUE && ThemeManager.Instance.boolDisplayRest)
                {
                    MessageBox.Show("More than " + ConstantHelper.BRANCHMAPPINGDATALIMITVALUE + " records.Please apply more filter");  
                    return;
                }
                this.ControlBox = false;
                this.Enabled = false;
                // unselectedIds is rebuilt in the same Size:Id, form that btnPrevious_Click uses.
                ThemeManager.Instance.unselectedIds = string.Empty;
                //Remove unselected record from BranchMapping from temporary table 'ufa_rtm'
                foreach (DataGridViewRow row in dgSelectOption.Rows)
                {
                    ThemeManager.Instance.MapControl.WaitForResponse();
                    if (!Convert.ToBoolean(row.Cells[0].Value))
                    {
                        // Add Coma and convert gridview data to int
                        ThemeManager.Instance.unselectedIds = ThemeManager.Instance.unselectedIds + row.Cells["Size"].Value?.ToString() + ":" + row.Cells["Id"].Value?.ToString() + ",";
                    }
                }
                if (txtMaxItems.Text == string.Empty)
                {
                    MessageBox.Show("Please enter 'Max # of Individual Item' ");

                    return;
                }
                ThemeManager.Instance.FillDefaultBankColor();

                //Remove unselected records
                DataTable removeUnselectedItem = null;

                ThemeManager.Instance.maxNoOfIndividualCountInBMW = Convert.ToInt16(txtMaxItems.Text);

                // Holding Companies groups by Name here; every other choice groups by
                // colorByValue.
                if (((COLORBY)cmbColorby.Items[cmbColorby.SelectedIndex]).DISPLAY.ToUpper().Contains("HOLDING"))
                    _grouByColumnForColor = "Name";
                else
                    _grouByColumnForColor = ThemeManager.Instance.colorByValue;

                // With an empty grid the window closes without building a layer.
                if (dgSelectOption.Rows.Count == 0)
                {
                    MessageBox.Show("No Record to Display");
                    this.Close();
                    return;
                }

                DataTable dtGraduatedSymbol = null;

                string addIds = string.Empty;
                string newBranchInstituteIds = string.Empty;

                #region Show Progress bar (While Preparing Theme)
                ThemeManager.Instance.MapControl.WaitForResponse();
                ThemeManager.Instance.MapControl.ShowProgressBar();
                ThemeManager.Instance.MapControl.SetProgressBarValue(30);
                #endregion //End Show Progress bar (While Preparing Theme)


                int count = 0;
                
                // Rebuilt from the grid's current ticks and Display colours, replacing the
                // dictionary filled when the grid was shown.
                ThemeManager.Instance.colorForBankIndividualTheme = new Dictionary<string, Color>();
                //Fill Dictionary Collection
                for (int rowIndex = 0; rowIndex < dgSelectOption.Rows.Count; rowIndex++)
                {
                    ThemeManager.Instance.MapControl.WaitForResponse();
                    // Only ticked rows count, and only until count reaches the Max # cap. Keys:
                    // Default uses Name, Type uses Name:Type, other modes use the group value and
                    // skip already-present values without counting them but still add their Id to
                    // addIds. E.g. cap 2, Name mode, ticked rows A, B, C: A and B are added, C is
                    // skipped.
                    if (count < ThemeManager.Instance.maxNoOfIndividualCountInBMW && dgSelectOption.Rows[rowIndex].Cells[0].Value != null && Convert.ToBoolean(dgSelectOption.Rows[rowIndex].Cells[0].Value))
                    {
                        ThemeManager.Instance.MapControl.WaitForResponse();

                        if (ThemeManager.Instance.colorByValue == "Default")
                        {
                            ThemeManager.Instance.colorForBankIndividualTheme.Add(dgSelectOption.Rows[rowIndex].Cells["Name"].Value.ToString().Trim(), dgSelectOption.Rows[rowIndex].Cells["Display"].Style.BackColor);
                            count++;
                        }
                        else if (ThemeManager.Instance.colorByValue != "Type")
                        {
                            if (!ThemeManager.Instance.colorForBankIndividualTheme.ContainsKey(dgSelectOption.Rows[rowIndex].Cells[_grouByColumnForColor].Value.ToString().Trim()))
                            {
                                ThemeManager.Instance.colorForBankIndividualTheme.Add(dgSelectOption.Rows[rowIndex].Cells[_grouByColumnForColor].Value.ToString().Trim(), dgSelectOption.Rows[rowIndex].Cells["Display"].Style.BackColor);
                                count++;
                            }
                        }
                        else
                        {
                            ThemeManager.Instance.colorForBankIndividualTheme.Add(dgSelectOption.Rows[rowIndex].Cells["Name"].Value.ToString().Trim() + ":" + dgSelectOption.Rows[rowIndex].Cells[_grouByColumnForColor].Value.ToString().Trim(), dgSelectOption.Rows[rowIndex].Cells["Display"].Style.BackColor);
                            count++;
                        }
                        addIds = addIds + dgSelectOption.Rows[rowIndex].Cells["Id"].Value?.ToString() + ",";
                    }
                    // Every grid row's Id goes here, ticked or not.
                    newBranchInstituteIds = newBranchInstituteIds + dgSelectOption.Rows[rowIndex].Cells["Id"].Value?.ToString() + ",";
                }

                //get Unslection top200 ids also so that branch on unselect deposit item should be included
                foreach (DataRow dr in _finalTableFromPrevWindow.Rows)
                {
                    // The comma-wrapped search avoids partial matches, e.g. ,12, is not found
                    // inside ,112,. Grid ids 5,7, plus table ids 5 and 9 give 5,7,9,.
                    if (!(("," + newBranchInstituteIds).Contains("," + dr["Id"].ToString() + ",")))
                        newBranchInstituteIds = newBranchInstituteIds + dr["Id"].ToString() + ",";
                }

                // Trailing comma removed, e.g. 5,7,9, becomes 5,7,9.
                if (addIds != string.Empty)
                    addIds = addIds.Trim().Remove(addIds.Trim().LastIndexOf(","));

                //Remove last comma
                if (newBranchInstituteIds != string.Empty)
                    newBranchInstituteIds = newBranchInstituteIds.Trim().Remove(newBranchInstituteIds.Trim().LastIndexOf(","));

                // Cleared first; only the filtered branch below stores the id list it used.
                ThemeManager.Instance.branchInstituteIds = string.Empty;

                // With isSpecificInstAllChecked and Display Rest the queries take no id list; the
                // second query (last-but-one argument 1) runs only when Graduated Symbol is
                // ticked, otherwise dtGraduatedSymbol stays null.
                if (ThemeManager.Instance.isSpecificInstAllChecked && ThemeManager.Instance.boolDisplayRest)//Matches with Top 200 Deposit Grid
                {
                    //Get records count for BranchMapping and records with graduated symbol's value A
                    removeUnselectedItem = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, ThemeManager.Instance.instituteType, 1, string.Empty, string.Empty, ThemeManager.Instance.parentPath, 0, ThemeManager.Instance.colorByValue);

                    //also fetch graduated point size only if gragient checkbox is checked
                    if (chkGraduatedSymbol.Checked)
                    {
                        dtGraduatedSymbol = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, ThemeManager.Instance.instituteType, 1, string.Empty, string.Empty, ThemeManager.Instance.parentPath, 1, ThemeManager.Instance.colorByValue);
                    }
                }
                else if (!ThemeManager.Instance.isSpecificInstAllChecked || (ThemeManager.Instance.isSpecificInstAllChecked && !ThemeManager.Instance.boolDisplayRest))
                {
                    // Get Top 200 deposit records from Get records count for BranchMapping and records with graduated symbol's value B
                    string variableContainsBranches = string.Empty;
                    // Display Rest sends every id, grid rows plus the rest of the table; otherwise
                    // only the ticked, capped ids in addIds. H_Name puts the list in the second id
                    // argument, other modes in the first, and both queries run whatever the
                    // Graduated Symbol box says.
                    if (ThemeManager.Instance.boolDisplayRest)
                        variableContainsBranches = newBranchInstituteIds;
                    else
                        variableContainsBranches = addIds;

                    ThemeManager.Instance.branchInstituteIds = variableContainsBranches;

                    if (ThemeManager.Instance.colorByValue == "H_Name")
                    {
                        removeUnselectedItem = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, ThemeManager.Instance.instituteType, 1, string.Empty, variableContainsBranches, ThemeManager.Instance.parentPath, 0, ThemeManager.Instance.colorByValue);

                        dtGraduatedSymbol = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, ThemeManager.Instance.instituteType, 1, string.Empty, variableContainsBranches, ThemeManager.Instance.parentPath, 1, ThemeManager.Instance.colorByValue);
                    }
                    else
                    {
                        removeUnselectedItem = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, ThemeManager.Instance.instituteType, 1, variableContainsBranches, string.Empty, ThemeManager.Instance.parentPath, 0, ThemeManager.Instance.colorByValue);

                        dtGraduatedSymbol = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, ThemeManager.Instance.instituteType, 1, variableContainsBranches, string.Empty, ThemeManager.Instance.parentPath, 1, ThemeManager.Instance.colorByValue);
                    }
                }
                //create temporary table and fill Bankdetails table and apply graduated symbol to it.
                ThemeManager.Instance.CreateBranchLayer(dtGraduatedSymbol, removeUnselectedItem, null);
                

                // Both wizard pages store their settings before this window closes.
                ThemeManager.Instance.MapControl.pbw.SaveBranchPeerMappingWindow();

                SaveBranchPeerMappingWindow();

                this.Close();

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                // Errors are handled and the window closed, the same as a completed finish.
                this.Close();
            }
            finally
            {
                // finally runs for every exit above, including the early returns, so the form is
                // always enabled again and _dialogResult reset.
                _dialogResult = DialogResult.None;
                this.ControlBox = true;
                this.Enabled = true;
            } 
        }
        
        #endregion End OK Button Event
        private void chlLabelBy_SelectedIndexChanged(object sender, EventArgs e)
        {
            // labelByValue holds the chosen COLORBY VALUE, a column name.
            ThemeManager.Instance.labelByValue = ((COLORBY)chlLabelBy.Items[chlLabelBy.SelectedIndex]).VALUE;
        }

        /// <summary>
        /// To clear grid view
        /// </summary>
        public void clearGridView()
        {
            this.dgSelectOption.DataSource = null;
        }

        private void chkGraduatedSymbol_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox cmb = sender as CheckBox;

            //Global flag
            ThemeManager.Instance.showGraduatedSymbol = cmb.Checked;
        }

        private void chkDisplayRest_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox cmb = sender as CheckBox;

            // Ticking Display Rest paints unticked rows (null or false) with the rest colour, but
            // only when _gridViewRowsColors holds one entry per row; unticking gives every row
            // back its saved colour.
            for (int i = 0; i < dgSelectOption.Rows.Count; i++)
            {
                if (cmb.Checked && _gridViewRowsColors != null && _gridViewRowsColors.Length == dgSelectOption.Rows.Count)
                {
                    if(dgSelectOption.Rows[i].Cells[0].Value == null || (dgSelectOption.Rows[i].Cells[0].Value != null && !Convert.ToBoolean(dgSelectOption.Rows[i].Cells[0].Value)))
                    {
                        dgSelectOption.Rows[i].Cells["Display"].Style.BackColor = lblDisplayRest.BackColor;
                    }
                }
                else if (!cmb.Checked)
                {
                    dgSelectOption.Rows[i].Cells["Display"].Style.BackColor = _gridViewRowsColors[i];
                }
            }
        }

        /// <summary>
        /// To prevent keypad buttons on selectedchagedoption of combobox (While using keypad, value keep onchanging)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Disallow the tab key.
            if (e.KeyChar == Convert.ToChar(9))
                e.Handled = true;
            else
                e.Handled = true;
        }

        /// <summary>
        /// To get selected ids in string
        /// </summary>
        /// <returns></returns>
        private string GetSelectedIds()
        {
            // Queries with the same filters as the Finish queries (numeric argument 1) and builds
            // _selectedInstituteIds for cmbColorby_SelectedIndexChanged; without
            // isSpecificInstAllChecked the query is narrowed by ThemeManager's InstitutionsIds and
            // HoldingssIds.
            try
            {
                DataTable tempGridTable = null;
                if (ThemeManager.Instance.isSpecificInstAllChecked)
                {
                    tempGridTable = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, ThemeManager.Instance.instituteType, 1, string.Empty, string.Empty, ThemeManager.Instance.parentPath, 0, ThemeManager.Instance.colorByValue);
                }
                else
                {
                    tempGridTable = SQLDBManager.Instance.BranchMappingInstitutionData(ThemeManager.Instance.databaseName, ThemeManager.Instance.tableName, ThemeManager.Instance.searchWhere, ThemeManager.Instance.bankTypeSelected, ThemeManager.Instance.branchDepositAmtOperator, ThemeManager.Instance.LeftAmount, ThemeManager.Instance.RightAmount, ThemeManager.Instance.getSelectedBranchLocation, ThemeManager.Instance.instituteType, 1, ThemeManager.Instance.InstitutionsIds, ThemeManager.Instance.HoldingssIds, ThemeManager.Instance.parentPath, 0, ThemeManager.Instance.colorByValue);
                }
                
                if (tempGridTable != null)
                {
                    int count = 0;
                    if (ThemeManager.Instance.colorByValue == string.Empty)
                        ThemeManager.Instance.colorByValue = "Name";

                    // An empty result returns an empty string but leaves _selectedInstituteIds at
                    // its previous value.
                    if (tempGridTable == null || tempGridTable.Rows.Count == 0)
                        return string.Empty;

                    _selectedInstituteIds = string.Empty;
                    foreach (DataRow dr in tempGridTable.Rows)
                    {
                        // H_Id is collected when colouring by H_Name and Id otherwise, e.g. rows
                        // with Id 3 and 8 give 3,8 once the trailing comma is removed.
                        if (ThemeManager.Instance.colorByValue == "H_Name")
                            _selectedInstituteIds += dr["H_Id"].ToString() + ",";
                        else
                            _selectedInstituteIds += dr["Id"].ToString() + ",";
                        count++;
                        
                    }
                    if (_selectedInstituteIds != string.Empty)
                        _selectedInstituteIds = _selectedInstituteIds.Trim().Remove(_selectedInstituteIds.Trim().LastIndexOf(","));
                }
                
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return string.Empty;
            }
            return _selectedInstituteIds;

        }

        /// <summary>
        /// on form open
        /// </summary>
        public void LoadLegendDataOnWindow()
        {
            // Restores this page from ThemeManager.branchPeerMappingFilters, mirroring
            // SaveBranchPeerMappingWindow; setting check boxes and combo indexes to different
            // values runs their changed handlers, so a different Color by index re-queries and
            // refills the grid.
            try
            {
                this.txtMaxItems.Text = ThemeManager.Instance.branchPeerMappingFilters.MaxIndividualIteems;
                this.chkDisplayRest.Checked = ThemeManager.Instance.branchPeerMappingFilters.displayRestSelected;
                this.lblDisplayRest.BackColor = ThemeManager.Instance.branchPeerMappingFilters.displayRestColor;
                // The rest style's colour is kept in step with the restored swatch colour.
                ThemeManager.Instance.BMWDisplayRestBranchStyle.Color = this.lblDisplayRest.BackColor;

                this.styleSampleBitmapButtonBranchSymbol.SymbolStyle = ThemeManager.Instance.branchPeerMappingFilters.defaultBranchSymbol;
                ThemeManager.Instance.defaultBranchPointStyleToApply = this.styleSampleBitmapButtonBranchSymbol.SymbolStyle;
                // Saved indexes point into the lists the constructor builds, so they depend on
                // that item order.
                this.cmbColorby.SelectedIndex = ThemeManager.Instance.branchPeerMappingFilters.ColorByColumn;
                this.chkGraduatedSymbol.Checked = ThemeManager.Instance.branchPeerMappingFilters.GraduatedSymbolApplied;
                this.chlLabelBy.SelectedIndex = ThemeManager.Instance.branchPeerMappingFilters.LabelByColumn;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        
        public void SaveBranchPeerMappingWindow()
        {
            try
            {
                // Color by and Label by are stored as indexes and the item cap as text, the forms
                // LoadLegendDataOnWindow reads back.
                ThemeManager.Instance.branchPeerMappingFilters.MaxIndividualIteems = this.txtMaxItems.Text;
                ThemeManager.Instance.branchPeerMappingFilters.displayRestSelected = this.chkDisplayRest.Checked;
                ThemeManager.Instance.branchPeerMappingFilters.displayRestColor = this.lblDisplayRest.BackColor;
                ThemeManager.Instance.branchPeerMappingFilters.defaultBranchSymbol = this.styleSampleBitmapButtonBranchSymbol.SymbolStyle;
                ThemeManager.Instance.branchPeerMappingFilters.ColorByColumn = this.cmbColorby.SelectedIndex;
                ThemeManager.Instance.branchPeerMappingFilters.GraduatedSymbolApplied = this.chkGraduatedSymbol.Checked;
                ThemeManager.Instance.branchPeerMappingFilters.LabelByColumn = this.chlLabelBy.SelectedIndex;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Returns the Id of each unticked row (null or false) as a comma list with no trailing
        /// comma, e.g. 4,9, or an empty string when all are ticked or on error; unlike
        /// unselectedIds it has no Size prefix.
        /// </summary>
        public string LoadBMW2Grid()
        {
            try
            {
                string unselectedRows = string.Empty;
                foreach (DataGridViewRow row in dgSelectOption.Rows)
                {
                    if (row.Cells[0].Value == null || !Convert.ToBoolean(row.Cells[0].Value))
                    {
                        // Add Coma and convert gridview data to int
                        unselectedRows = unselectedRows + row.Cells["Id"].Value?.ToString() + ",";
                    }
                }

                if (unselectedRows != string.Empty)
                    unselectedRows = unselectedRows.Remove(unselectedRows.LastIndexOf(","));

                return unselectedRows;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return string.Empty;
            }
        }
        
    }
}

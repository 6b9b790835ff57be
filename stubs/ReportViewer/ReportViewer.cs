// Stand-in for the WinForms report viewer (namespace Microsoft.Reporting.WinForms). It does not read or render
// the report definition: RefreshReport shows the rows of the report's first data source in a grid.
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace Microsoft.Reporting.WinForms
{
    /// <summary>
    /// A named table of rows for a report; the name matches a data set of the report definition.
    /// </summary>
    public class ReportDataSource
    {
        public ReportDataSource(string name, System.Data.DataTable value)
        {
            Value = value;
        }

        public object Value { get; set; }
    }

    public class LocalReport
    {
        /// <summary>
        /// The report definition file.
        /// </summary>
        public string ReportPath { get; set; }

        public Collection<ReportDataSource> DataSources { get; } = new Collection<ReportDataSource>();
    }

    public class ReportViewer : UserControl
    {
        private readonly DataGridView grid = new DataGridView();

        public ReportViewer()
        {
            grid.Dock = DockStyle.Fill;
            grid.ReadOnly = true;
            grid.AllowUserToAddRows = false;
            Controls.Add(grid);
        }

        public LocalReport LocalReport { get; } = new LocalReport();

        public void RefreshReport()
        {
            grid.DataSource = LocalReport.DataSources.Count > 0 ? LocalReport.DataSources[0].Value : null;
        }
    }
}

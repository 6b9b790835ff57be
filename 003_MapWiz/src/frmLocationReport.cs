using System;
using System.IO;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace MapWiz
{
    /// <summary>
    /// The branch-location report: shows ReportDS through the report definition LocationReport.rdlc in the
    /// folder ReportPath. Both must be set before the window is shown.
    /// </summary>
    public class frmLocationReport : Form
    {
        private readonly ReportViewer reportViewer = new ReportViewer();

        public frmLocationReport()
        {
            this.Text = "Branch Location Report";
            this.Size = new System.Drawing.Size(1000, 700);
            this.StartPosition = FormStartPosition.CenterScreen;
            this.reportViewer.Dock = DockStyle.Fill;
            this.Controls.Add(this.reportViewer);
        }

        public ReportDataSource ReportDS { get; set; }

        public string ReportPath { get; set; }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            this.reportViewer.LocalReport.ReportPath = Path.Combine(ReportPath, "LocationReport.rdlc");
            this.reportViewer.LocalReport.DataSources.Add(ReportDS);
            this.reportViewer.RefreshReport();
        }
    }
}

// Stand-in for Crystal Reports' viewer control (CrystalDecisions.Windows.Forms): shows each table
// handed to the report in a grid on its own tab, and the parameter values on a last tab.
using System;
using System.Data;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace CrystalDecisions.Windows.Forms
{
    public delegate void RefreshEventHandler(object source, ViewerEventArgs e);

    public class ViewerEventArgs : EventArgs
    {
    }

    public class CrystalReportViewer : UserControl
    {
        readonly TabControl _tabs = new TabControl { Dock = DockStyle.Fill };
        object _reportSource;
        ParameterFields _parameters;

#pragma warning disable CS0067 // raised by the vendor's refresh button, which this stand-in lacks
        public event RefreshEventHandler ReportRefresh;
#pragma warning restore CS0067

        public CrystalReportViewer() { Controls.Add(_tabs); }

        /// <summary>
        /// This value is only stored here and selects no tab.
        /// </summary>
        public int ActiveViewIndex { get; set; }
        /// <summary>
        /// Only a ReportDocument gives table tabs; an .rpt path string, which the vendor viewer
        /// loads, gives no table tabs here.
        /// </summary>
        public object ReportSource { get => _reportSource; set { _reportSource = value; Mostrar(); } }
        public ParameterFields ParameterFieldInfo { get => _parameters; set { _parameters = value; Mostrar(); } }

        void Mostrar()
        {
            _tabs.TabPages.Clear();
            if (_reportSource is ReportDocument doc)
                foreach (var table in doc.Database.Tables)
                    AddGrid(table.Name, table.Data);
            if (_parameters == null || _parameters.Count == 0) return;
            var values = new DataTable();
            values.Columns.Add("Parametro");
            values.Columns.Add("Valor");
            foreach (var p in _parameters) values.Rows.Add(p.Key, Convert.ToString(p.Value));
            AddGrid("Parâmetros", values);
        }

        void AddGrid(string title, object data)
        {
            var page = new TabPage(title);
            page.Controls.Add(new DataGridView
            {
                Dock = DockStyle.Fill, DataSource = data, ReadOnly = true,
                AllowUserToAddRows = false, AllowUserToDeleteRows = false,
                AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            });
            _tabs.TabPages.Add(page);
        }
    }
}

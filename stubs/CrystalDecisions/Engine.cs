// Stand-in for Crystal Reports' engine (CrystalDecisions.CrystalReports.Engine / .Shared): only the
// types and members the program calls. No .rpt layout is read: a report is the tables handed to it
// (created on first use by name) and its parameter values, which the stand-in viewer shows.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using CrystalDecisions.Shared;

namespace CrystalDecisions.Shared
{
    public class ConnectionInfo
    {
        public string ServerName { get; set; } = "";
        public string DatabaseName { get; set; } = "";
        public string UserID { get; set; } = "";
        public string Password { get; set; } = "";
        public bool IntegratedSecurity { get; set; }
    }

    public class TableLogOnInfo
    {
        public ConnectionInfo ConnectionInfo { get; set; } = new ConnectionInfo();
    }

    public enum ReportObjectKind { SubreportObject }

    /// <summary>Parameter values by name, in the order they were set.</summary>
    public class ParameterFields : List<KeyValuePair<string, object>>
    {
        public void Set(string name, object value)
        {
            int i = FindIndex(p => p.Key == name);
            if (i < 0) Add(new KeyValuePair<string, object>(name, value));
            else this[i] = new KeyValuePair<string, object>(name, value);
        }
    }
}

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : IDisposable
    {
        public Database Database { get; } = new Database();
        public ReportDefinition ReportDefinition { get; } = new ReportDefinition();
        public DataDefinition DataDefinition { get; } = new DataDefinition();
        public ParameterFields ParameterFields { get; } = new ParameterFields();

        /// <summary>
        /// Reads nothing and accepts any path, even a missing file, whereas Crystal Reports' Load
        /// opens the .rpt and throws when it cannot.
        /// </summary>
        public void Load(string fileName) { }
        /// <summary>
        /// Each call gives a new, empty document that is not connected to this one, so data set on
        /// it never reaches this report's viewer; Crystal Reports returns the loaded report's own
        /// subreport.
        /// </summary>
        public ReportDocument OpenSubreport(string name) => new ReportDocument();
        public void SetParameterValue(string name, object value) => ParameterFields.Set(name, value);
        /// <summary>
        /// Here the index counts only values already set by name, not the report's defined
        /// parameters as in Crystal Reports, so an index not yet set throws.
        /// </summary>
        public void SetParameterValue(int index, object value) => ParameterFields.Set(ParameterFields[index].Key, value);
        public void Dispose() { }
    }

    public class Database
    {
        public Tables Tables { get; } = new Tables();
    }

    public class Tables : IEnumerable<Table>
    {
        readonly List<Table> _tables = new List<Table>();
        public Table this[int index] => _tables[index];
        public Table this[string name]
        {
            get
            {
                var t = _tables.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
                if (t == null) _tables.Add(t = new Table(name));
                return t;
            }
        }
        public IEnumerator<Table> GetEnumerator() => _tables.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Table
    {
        public Table(string name) { Name = name; }
        public string Name { get; }
        public TableLogOnInfo LogOnInfo { get; private set; } = new TableLogOnInfo();
        /// <summary>The rows handed over, as a table of their public fields and properties.</summary>
        public DataTable Data { get; private set; }

        public void ApplyLogOnInfo(TableLogOnInfo logOnInfo) { LogOnInfo = logOnInfo; }

        public void SetDataSource(object source)
        {
            if (source is DataTable dt) { Data = dt; return; }
            if (source is DataSet ds) { Data = ds.Tables[0]; return; }
            var items = ((IEnumerable)source).Cast<object>().ToList();
            var type = source.GetType().GetInterfaces().Concat(new[] { source.GetType() })
                .Where(i => i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IEnumerable<>))
                .Select(i => i.GetGenericArguments()[0]).FirstOrDefault() ?? items.FirstOrDefault()?.GetType() ?? typeof(object);
            var members = type.GetMembers(BindingFlags.Public | BindingFlags.Instance)
                .Where(m => m is FieldInfo || (m is PropertyInfo p && p.CanRead && p.GetIndexParameters().Length == 0)).ToList();
            Data = new DataTable(Name);
            foreach (var m in members)
            {
                var t = m is FieldInfo f ? f.FieldType : ((PropertyInfo)m).PropertyType;
                Data.Columns.Add(m.Name, Nullable.GetUnderlyingType(t) ?? t);
            }
            foreach (var item in items)
                Data.Rows.Add(members.Select(m => (m is FieldInfo f ? f.GetValue(item) : ((PropertyInfo)m).GetValue(item)) ?? DBNull.Value).ToArray());
        }
    }

    public class ReportDefinition
    {
        /// <summary>
        /// This list is always empty here because no layout is loaded, so a walk over the sections
        /// finds no subreports.
        /// </summary>
        public List<Section> Sections { get; } = new List<Section>();
    }

    public class Section
    {
        public List<ReportObject> ReportObjects { get; } = new List<ReportObject>();
    }

    public class ReportObject
    {
        public ReportObjectKind Kind { get; protected set; }
    }

    public class SubreportObject : ReportObject
    {
        public SubreportObject() { Kind = ReportObjectKind.SubreportObject; }
        public string SubreportName { get; set; }
        public ReportDocument OpenSubreport(string name) => new ReportDocument().OpenSubreport(name);
    }

    public class DataDefinition
    {
        public FormulaFieldDefinitions FormulaFields { get; } = new FormulaFieldDefinitions();
    }

    public class FormulaFieldDefinitions
    {
        readonly List<FormulaFieldDefinition> _formulas = new List<FormulaFieldDefinition>();
        public FormulaFieldDefinition this[int index] => _formulas[index];
        public FormulaFieldDefinition this[string name]
        {
            get
            {
                var f = _formulas.FirstOrDefault(x => x.Name == name);
                if (f == null) _formulas.Add(f = new FormulaFieldDefinition { Name = name });
                return f;
            }
        }
    }

    public class FormulaFieldDefinition
    {
        public string Name { get; set; }
        public string Text { get; set; }
    }
}

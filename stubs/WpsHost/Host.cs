// Stand-in for the spreadsheet program (Excel or WPS) that loads the add-ins. It shows the first
// sheet in a grid, seeded from a CSV file, makes the grid's selection the workbook's Selection,
// and shows the add-in's ribbon as buttons. It loads the Excel add-in as VSTO does (ThisAddIn,
// then ReceiptRibbon's buttons) or, with --com, the COM add-in (OnConnection, GetCustomUI, the
// ribbon XML's onLoad, getImage and onAction callbacks).
//   WpsHost.exe [--com] <add-in dll> [rows.csv]
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using AddInDesignerObjects;
using Microsoft.Office.Core;
using Microsoft.Office.Tools.Ribbon;
using Excel = Microsoft.Office.Interop.Excel;

namespace WpsHost
{
    class RibbonControl : IRibbonControl
    {
        public string Id { get; set; }
    }

    class HostForm : Form, IRibbonUI
    {
        readonly Excel.Application app = new Excel.Application();
        readonly FlowLayoutPanel ribbon = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 86, BackColor = Color.WhiteSmoke };
        readonly DataGridView grid = new DataGridView { Dock = DockStyle.Fill, AllowUserToAddRows = false };
        readonly Dictionary<string, Button> comButtons = new Dictionary<string, Button>();
        object comAddIn;
        string getImage;
        bool filling;

        [STAThread]
        static void Main(string[] args)
        {
            bool com = args.Contains("--com");
            var rest = args.Where(a => a != "--com").ToArray();
            if (rest.Length == 0)
            {
                Console.Error.WriteLine("usage: WpsHost.exe [--com] <add-in dll> [rows.csv]");
                Environment.Exit(2);
            }
            Application.EnableVisualStyles();
            var form = new HostForm();
            if (rest.Length > 1) form.LoadCsv(rest[1]);
            form.LoadAddIn(Path.GetFullPath(rest[0]), com);
            Application.Run(form);
        }

        HostForm()
        {
            Text = "WpsHost";
            Size = new Size(1000, 640);
            Controls.Add(grid);
            Controls.Add(ribbon);
            grid.SelectionChanged += (s, e) => SelectionToSheet();
            grid.CellValueChanged += (s, e) =>
            {
                if (!filling && e.RowIndex >= 0) app.ActiveSheet.Cells[e.RowIndex + 1, e.ColumnIndex + 1] = grid[e.ColumnIndex, e.RowIndex].Value;
            };
            Activated += (s, e) => app.OnWindowActivate();
            ShowSheet();
        }

        /// <summary>Fills the first sheet with the CSV file's rows; numbers are stored as numbers.</summary>
        void LoadCsv(string file)
        {
            int row = 0;
            foreach (var line in File.ReadAllLines(file))
            {
                row++;
                var fields = SplitCsv(line);
                for (int col = 0; col < fields.Count; col++)
                {
                    var text = fields[col];
                    app.ActiveSheet.Cells[row, col + 1] = double.TryParse(text, System.Globalization.NumberStyles.Float,
                        System.Globalization.CultureInfo.InvariantCulture, out var number) ? (object)number : text;
                }
            }
            Text = "WpsHost - " + Path.GetFileName(file);
            ShowSheet();
        }

        static List<string> SplitCsv(string line)
        {
            var fields = new List<string>();
            var field = new System.Text.StringBuilder();
            bool quoted = false;
            for (int i = 0; i < line.Length; i++)
            {
                char c = line[i];
                if (quoted && c == '"' && i + 1 < line.Length && line[i + 1] == '"') { field.Append('"'); i++; }
                else if (c == '"') quoted = !quoted;
                else if (c == ',' && !quoted) { fields.Add(field.ToString()); field.Clear(); }
                else field.Append(c);
            }
            fields.Add(field.ToString());
            return fields;
        }

        void ShowSheet()
        {
            var sheet = app.ActiveSheet;
            filling = true;
            grid.Columns.Clear();
            int cols = Math.Max(sheet.UsedColumns, 10), rows = Math.Max(sheet.UsedRows, 30);
            for (int c = 1; c <= cols; c++) grid.Columns.Add(Excel.Range.ColumnName(c), Excel.Range.ColumnName(c));
            grid.Rows.Add(rows);
            for (int r = 1; r <= rows; r++)
            {
                grid.Rows[r - 1].HeaderCell.Value = r.ToString();
                for (int c = 1; c <= cols; c++) grid[c - 1, r - 1].Value = ((Excel.Range)sheet.Cells[r, c]).Value;
            }
            grid.RowHeadersWidth = 60;
            filling = false;
        }

        /// <summary>The grid's selected cells, as one rectangle, become the workbook's Selection.</summary>
        void SelectionToSheet()
        {
            if (filling || grid.SelectedCells.Count == 0) return;
            var cells = grid.SelectedCells.Cast<DataGridViewCell>().ToList();
            var range = Excel.Range.Of(app.ActiveSheet, cells.Min(c => c.RowIndex) + 1, cells.Min(c => c.ColumnIndex) + 1,
                cells.Max(c => c.RowIndex) + 1, cells.Max(c => c.ColumnIndex) + 1);
            // Rows picked by their headers are whole rows, as in the spreadsheet.
            (grid.SelectedRows.Count > 0 ? range.EntireRow : range).Select();
        }

        void LoadAddIn(string dll, bool com)
        {
            // An installer records the add-in's folder; the add-ins read it from here.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("bjnmpr").SetValue("path", Path.GetDirectoryName(dll));
            // As the host gives an add-in its own folder, assemblies it asks for by name load from there.
            AppDomain.CurrentDomain.AssemblyResolve += (s, e) =>
            {
                var file = Path.Combine(Path.GetDirectoryName(dll), new AssemblyName(e.Name).Name + ".dll");
                return File.Exists(file) ? Assembly.LoadFrom(file) : null;
            };
            var assembly = Assembly.LoadFrom(dll);
            if (com) LoadComAddIn(assembly);
            else LoadVstoAddIn(assembly);
        }

        void LoadVstoAddIn(Assembly assembly)
        {
            var type = assembly.GetTypes().First(t => t.Name == "ThisAddIn");
            var addIn = Activator.CreateInstance(type, app);
            var rib = (RibbonBase)type.GetMethod("Startup").Invoke(addIn, null);
            foreach (var tab in rib.Tabs)
            {
                AddTabLabel(tab.Label);
                foreach (var group in tab.Groups)
                    foreach (var button in group.Items.OfType<RibbonButton>())
                        AddButton(button.Name, button.Label, button.Image, button.PerformClick);
            }
        }

        void LoadComAddIn(Assembly assembly)
        {
            var type = assembly.GetTypes().First(t => typeof(IDTExtensibility2).IsAssignableFrom(t));
            comAddIn = Activator.CreateInstance(type);
            Array custom = new object[0];
            ((IDTExtensibility2)comAddIn).OnConnection(app, ext_ConnectMode.ext_cm_Startup, null, ref custom);
            var xml = (comAddIn as IRibbonExtensibility)?.GetCustomUI("Microsoft.Excel.Workbook");
            if (!string.IsNullOrEmpty(xml))
            {
                var doc = new XmlDocument();
                doc.LoadXml(xml);
                var onLoad = doc.DocumentElement.GetAttribute("onLoad");
                if (onLoad != "") Call(onLoad, this);
                foreach (XmlElement tab in doc.GetElementsByTagName("tab")) AddTabLabel(tab.GetAttribute("label"));
                // Only button elements are shown, each with a fixed label and an image fetched
                // once; Office also shows other control types and calls callbacks such as getLabel
                // or getEnabled, which this stub never reads.
                foreach (XmlElement b in doc.GetElementsByTagName("button"))
                {
                    var control = new RibbonControl { Id = b.GetAttribute("id") };
                    getImage = b.GetAttribute("getImage");
                    var image = getImage == "" ? null : Call(getImage, control) as Image;
                    var onAction = b.GetAttribute("onAction");
                    comButtons[control.Id] = AddButton(control.Id, b.GetAttribute("label"), image, () => Call(onAction, control));
                }
            }
            ((IDTExtensibility2)comAddIn).OnStartupComplete(ref custom);
        }

        object Call(string method, object argument)
        {
            try
            {
                return comAddIn.GetType().GetMethod(method).Invoke(comAddIn, new[] { argument });
            }
            catch (TargetInvocationException e)
            {
                MessageBox.Show(e.InnerException.ToString(), "WpsHost");
                return null;
            }
        }

        void AddTabLabel(string label)
        {
            ribbon.Controls.Add(new Label { Text = label, AutoSize = false, Size = new Size(110, 80), TextAlign = ContentAlignment.MiddleCenter, Font = new Font(Font, FontStyle.Bold) });
        }

        Button AddButton(string name, string label, Image image, Action click)
        {
            var button = new Button
            {
                Name = name, Text = label, Image = image, Size = new Size(90, 78),
                TextImageRelation = TextImageRelation.ImageAboveText, FlatStyle = FlatStyle.Flat
            };
            button.Click += (s, e) => click();
            ribbon.Controls.Add(button);
            Console.WriteLine("button " + name + " " + label + (image == null ? "" : " with image"));
            return button;
        }

        /// <summary>
        /// Unlike Office, which asks again for every callback of an invalidated control, this stub
        /// only calls the image callback again, always by the getImage name of the last button read
        /// from the ribbon XML, and it ignores ids that have no button here.
        /// </summary>
        public void InvalidateControl(string ControlID)
        {
            if (comButtons.TryGetValue(ControlID, out var button) && getImage != "")
                button.Image = Call(getImage, new RibbonControl { Id = ControlID }) as Image;
        }
    }
}

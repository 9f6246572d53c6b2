// Stand-in for Excel (a whole host program, reached through Microsoft.Office.Interop.Excel): only
// the members FRClient calls. A workbook keeps its cells and is saved as tab-separated text
// (UTF-8, one line a row), which Open reads back.
namespace Microsoft.Office.Interop.Excel
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Text;

    public class ApplicationClass
    {
        public Workbooks Workbooks { get; } = new Workbooks();

        /// <summary>
        /// Neither flag is read here: SaveAs replaces an existing file without asking, while Excel
        /// with DisplayAlerts on asks first.
        /// </summary>
        public bool DisplayAlerts { get; set; } = true;

        public bool AlertBeforeOverwriting { get; set; } = true;

        public void Quit()
        {
            this.Workbooks.Close();
        }
    }

    public class Workbooks
    {
        private readonly List<Workbook> open = new List<Workbook>();

        public Workbook Add()
        {
            var book = new Workbook();
            this.open.Add(book);
            return book;
        }

        public Workbook Open(string Filename)
        {
            var book = this.Add();
            string[] lines = File.ReadAllLines(Filename.Replace('\\', Path.DirectorySeparatorChar), Encoding.UTF8);
            for (int r = 0; r < lines.Length; r++)
            {
                string[] cells = lines[r].Split('\t');
                for (int c = 0; c < cells.Length; c++)
                {
                    if (cells[c].Length > 0) book.Sheet.Cells[r + 1, c + 1] = cells[c];
                }
            }
            return book;
        }

        public void Close()
        {
            this.open.Clear();
        }
    }

    public class Workbook
    {
        internal readonly Worksheet Sheet = new Worksheet();

        public Sheets Worksheets => new Sheets(this.Sheet);

        /// <summary>
        /// Empty body in this stub: the workbook stays in the Workbooks list until Close or Quit
        /// there, while Excel's Workbook.Close closes the book.
        /// </summary>
        public void Close()
        {
        }
    }

    public class Sheets
    {
        private readonly Worksheet sheet;

        internal Sheets(Worksheet sheet)
        {
            this.sheet = sheet;
        }

        /// <summary>A workbook here has one sheet, Worksheets(1).</summary>
        public Worksheet this[object Index]
        {
            get
            {
                if (Convert.ToInt32(Index) != 1) throw new ArgumentOutOfRangeException(nameof(Index));
                return this.sheet;
            }
        }
    }

    public class Worksheet
    {
        internal readonly Dictionary<Tuple<int, int>, object> Values = new Dictionary<Tuple<int, int>, object>();
        internal readonly Dictionary<Tuple<int, int>, string> Formats = new Dictionary<Tuple<int, int>, string>();

        public Worksheet()
        {
            this.Cells = new Range(this, 0, 0);
        }

        public Range Cells { get; }

        public void SaveAs(string Filename)
        {
            int rows = this.Values.Keys.Select(k => k.Item1).DefaultIfEmpty(0).Max();
            int cols = this.Values.Keys.Select(k => k.Item2).DefaultIfEmpty(0).Max();
            var text = new StringBuilder();
            for (int r = 1; r <= rows; r++)
            {
                var line = new List<string>();
                for (int c = 1; c <= cols; c++)
                {
                    line.Add(new Range(this, r, c).Text.Replace('\t', ' ').Replace('\r', ' ').Replace('\n', ' '));
                }
                text.Append(string.Join("\t", line)).Append('\n');
            }
            File.WriteAllText(Filename.Replace('\\', Path.DirectorySeparatorChar), text.ToString(), Encoding.UTF8);
        }
    }

    /// <summary>Cells (all of them, indexed by row and column) or one cell.</summary>
    public class Range
    {
        private readonly Worksheet sheet;
        private readonly Tuple<int, int> at;

        internal Range(Worksheet sheet, int row, int column)
        {
            this.sheet = sheet;
            this.at = Tuple.Create(row, column);
        }

        public object this[object RowIndex, object ColumnIndex]
        {
            get { return new Range(this.sheet, Convert.ToInt32(RowIndex), Convert.ToInt32(ColumnIndex)); }
            set { new Range(this.sheet, Convert.ToInt32(RowIndex), Convert.ToInt32(ColumnIndex)).Value = value is Range r ? r.Value : value; }
        }

        public object Value
        {
            get { return this.sheet.Values.TryGetValue(this.at, out object v) ? v : null; }
            set
            {
                if (value == null) this.sheet.Values.Remove(this.at);
                else this.sheet.Values[this.at] = value;
            }
        }

        /// <summary>
        /// Kept per cell but never used by Text or SaveAs in this stub, unlike Excel, where the
        /// number format decides the shown text.
        /// </summary>
        public string NumberFormat
        {
            get { return this.sheet.Formats.TryGetValue(this.at, out string f) ? f : "General"; }
            set { this.sheet.Formats[this.at] = value; }
        }

        /// <summary>The cell as shown: its value as text ("" when empty).</summary>
        public string Text => Convert.ToString(this.Value) ?? "";
    }
}

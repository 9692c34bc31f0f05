// Stand-in for Microsoft.Office.Interop.Excel. Excel is a host program that is not here, so this
// plain stand-in keeps in memory the workbooks, sheets and cells it is given, reached the way the
// Browser's export reaches Excel (New Application, Workbooks.Add, Worksheets(i), Delete,
// Cells(r, c).Address, Range(a, b).Value = array). When it is made Visible, it writes the first
// sheet of each workbook out as a .csv file and prints the file's path, so the export can be seen.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace Microsoft.Office.Interop.Excel
{
    public class Application
    {
        private bool visible;

        public Application()
        {
            Workbooks = new Workbooks();
        }

        public Workbooks Workbooks { get; }

        public bool UserControl { get; set; }

        public Workbook ActiveWorkbook => Workbooks.Count > 0 ? Workbooks[Workbooks.Count] : null;

        public Worksheet ActiveSheet => ActiveWorkbook.Worksheets[1];

        // All cells of the active sheet; index them as Cells(row, column).
        public Range Cells => ActiveSheet.Cells;

        public bool Visible
        {
            get { return visible; }
            set
            {
                visible = value;
                if (!value) return;
                foreach (Workbook book in Workbooks)
                {
                    string file = Path.Combine(Path.GetTempPath(),
                        book.Name + "-" + DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") + ".csv");
                    book.Worksheets[1].WriteCsv(file);
                    Console.WriteLine("Excel stand-in: " + book.Name + " written to " + file);
                }
            }
        }
    }

    public class Workbooks : IEnumerable<Workbook>
    {
        private readonly List<Workbook> books = new List<Workbook>();

        public int Count => books.Count;

        // Workbooks are numbered from 1.
        public Workbook this[int index] => books[index - 1];

        public Workbook Add(object Template = null)
        {
            var book = new Workbook("Book" + (books.Count + 1));
            books.Add(book);
            return book;
        }

        public IEnumerator<Workbook> GetEnumerator() => books.GetEnumerator();

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => books.GetEnumerator();
    }

    public class Workbook
    {
        public Workbook(string name)
        {
            Name = name;
            Worksheets = new Sheets();
            // A new workbook opens with three sheets, as Excel's default is.
            for (int i = 1; i <= 3; i++) Worksheets.List.Add(new Worksheet(Worksheets, "Sheet" + i));
        }

        public string Name { get; }

        public Sheets Worksheets { get; }
    }

    public class Sheets
    {
        internal readonly List<Worksheet> List = new List<Worksheet>();

        public int Count => List.Count;

        // Sheets are numbered from 1.
        public Worksheet this[int index] => List[index - 1];
    }

    public class Worksheet
    {
        private readonly Sheets owner;
        internal readonly Dictionary<Tuple<int, int>, object> Values = new Dictionary<Tuple<int, int>, object>();

        public Worksheet(Sheets owner, string name)
        {
            this.owner = owner;
            Name = name;
        }

        public string Name { get; }

        public Range Cells => new Range(this, 1, 1, int.MaxValue, int.MaxValue);

        // Range("A1", "C3") or Range("$A$1", "$C$3").
        public Range Range(object Cell1, object Cell2)
        {
            var from = Excel.Range.Parse(Convert.ToString(Cell1));
            var to = Excel.Range.Parse(Convert.ToString(Cell2));
            return new Range(this, from.Item1, from.Item2, to.Item1, to.Item2);
        }

        public void Delete()
        {
            owner.List.Remove(this);
        }

        internal void WriteCsv(string file)
        {
            int rows = Values.Keys.Select(k => k.Item1).DefaultIfEmpty(0).Max();
            int columns = Values.Keys.Select(k => k.Item2).DefaultIfEmpty(0).Max();
            using (var writer = new StreamWriter(file, false, Encoding.UTF8))
            {
                for (int r = 1; r <= rows; r++)
                {
                    var line = new List<string>();
                    for (int c = 1; c <= columns; c++)
                    {
                        Values.TryGetValue(Tuple.Create(r, c), out object v);
                        string s = Convert.ToString(v, CultureInfo.InvariantCulture) ?? "";
                        if (s.IndexOfAny(new[] { ',', '"', '\r', '\n' }) >= 0)
                            s = "\"" + s.Replace("\"", "\"\"") + "\"";
                        line.Add(s);
                    }
                    writer.WriteLine(string.Join(",", line));
                }
            }
        }
    }

    public class Range
    {
        private readonly Worksheet sheet;
        private readonly int row1, column1, row2, column2;

        internal Range(Worksheet sheet, int row1, int column1, int row2, int column2)
        {
            this.sheet = sheet;
            this.row1 = row1;
            this.column1 = column1;
            this.row2 = row2;
            this.column2 = column2;
        }

        // Cells(row, column), counted from 1 within this range.
        public Range this[object RowIndex, object ColumnIndex]
        {
            get
            {
                int r = row1 + Convert.ToInt32(RowIndex) - 1;
                int c = column1 + Convert.ToInt32(ColumnIndex) - 1;
                return new Range(sheet, r, c, r, c);
            }
        }

        // The absolute address of the range's top-left cell, as "$B$3".
        public string Address => "$" + ColumnName(column1) + "$" + row1;

        // A two-dimensional array of the range's size fills it, whatever its lower bounds.
        public object Value
        {
            set
            {
                var array = (Array)value;
                for (int r = row1; r <= row2; r++)
                    for (int c = column1; c <= column2; c++)
                        sheet.Values[Tuple.Create(r, c)] = array.GetValue(array.GetLowerBound(0) + r - row1, array.GetLowerBound(1) + c - column1);
            }
        }

        private static string ColumnName(int column)
        {
            string name = "";
            for (; column > 0; column = (column - 1) / 26)
                name = (char)('A' + (column - 1) % 26) + name;
            return name;
        }

        // "$C$4" or "C4" -> (4, 3).
        internal static Tuple<int, int> Parse(string address)
        {
            string a = address.Replace("$", "").ToUpperInvariant();
            int k = 0, column = 0;
            for (; k < a.Length && char.IsLetter(a[k]); k++)
                column = column * 26 + (a[k] - 'A' + 1);
            return Tuple.Create(int.Parse(a.Substring(k), CultureInfo.InvariantCulture), column);
        }
    }
}

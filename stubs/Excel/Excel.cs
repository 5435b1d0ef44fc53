// Stand-in for Microsoft.Office.Interop.Excel (Excel, a host program): the application, its workbooks and
// worksheet cells as the plug-in calls them; a workbook is a ClosedXML workbook, saved as a real .xlsx.
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel;

/// <summary>Excel itself (a new one is started by `new Application()`).</summary>
public class Application : _Application { }

public class _Application
{
    private readonly List<_Workbook> open = [];
    protected _Application() { Workbooks = new Workbooks(this); }
    public Application Application => (Application)this;
    public Workbooks Workbooks { get; }
    public bool Visible { get; set; }
    public _Workbook ActiveWorkbook => open.LastOrDefault();
    public object ActiveSheet => ActiveWorkbook?.ActiveSheet;
    internal _Workbook Open(_Workbook book) { open.Add(book); return book; }
    /// <summary>Ends Excel: every workbook still open is closed unsaved.</summary>
    public void Quit()
    {
        foreach (var book in open) book.Book.Dispose();
        open.Clear();
    }
}

public class Workbooks(_Application application)
{
    /// <summary>A new workbook with one empty sheet (the template argument is not read).</summary>
    public _Workbook Add(object Template) => application.Open(new _Workbook());
}

public class _Workbook
{
    internal readonly XLWorkbook Book = new();
    internal _Workbook() { ActiveSheet = new _Worksheet(this, Book.AddWorksheet("Sheet1")); }
    public _Worksheet ActiveSheet { get; }
}

public class _Worksheet
{
    private readonly _Workbook book;
    internal _Worksheet(_Workbook book, IXLWorksheet sheet) { this.book = book; Cells = new Range(sheet); }
    public Range Cells { get; }
    /// <summary>Saves the workbook that holds the sheet, as an .xlsx file.</summary>
    public void SaveAs(string Filename) => book.Book.SaveAs(Filename);
}

public class Range
{
    private readonly IXLWorksheet sheet;
    internal Range(IXLWorksheet sheet) { this.sheet = sheet; }
    /// <summary>Writes a value (text or number) into the cell at 1-based row and column.</summary>
    public object this[object RowIndex, object ColumnIndex]
    {
        set => sheet.Cell(Convert.ToInt32(RowIndex), Convert.ToInt32(ColumnIndex)).Value = XLCellValue.FromObject(value);
    }
}

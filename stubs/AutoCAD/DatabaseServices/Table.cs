// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Table: a grid of rows and columns whose cells hold a
// text or a block's symbol. Position is the top left corner; rows run down from it and columns to the right. As
// with AutoCAD's Standard table style, the first row is the title, one cell across the table.
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices;

public enum CellAlignment { TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7, BottomCenter = 8, BottomRight = 9 }

public class Table : Entity
{
    internal sealed class CellData
    {
        public string Text = "";
        public double TextHeight;
        public CellAlignment Alignment = CellAlignment.TopLeft;
        public ObjectId Block;
        public Color Color = Color.FromColorIndex(ColorMethod.ByBlock, 0);
        public CellData Copy() => (CellData)MemberwiseClone();
    }
    internal List<double> Heights = [], Widths = [];
    private Dictionary<(int Row, int Column), CellData> cells = [];

    public Point3d Position { get; set; }
    public ObjectId TableStyle { get; set; }
    public RowsCollection Rows => new(this);
    public ColumnsCollection Columns => new(this);
    public CellRange Cells => new(this, 0, 0, Heights.Count - 1, Widths.Count - 1);

    /// <summary>Gives the table this many rows and columns: new ones are added at the end, cells past the end dropped.</summary>
    public void SetSize(int rows, int columns)
    {
        if (rows < 1 || columns < 1) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput");
        while (Heights.Count > rows) Heights.RemoveAt(Heights.Count - 1);
        while (Heights.Count < rows) Heights.Add(10);
        while (Widths.Count > columns) Widths.RemoveAt(Widths.Count - 1);
        while (Widths.Count < columns) Widths.Add(60);
        foreach (var key in cells.Keys.Where(k => k.Row >= rows || k.Column >= columns).ToList()) cells.Remove(key);
    }
    /// <summary>
    /// The autoFit argument is ignored in this stub. Placed always scales a cell's block to 0.8 of
    /// the cell, whereas AutoCAD fits the block only when autoFit is set.
    /// </summary>
    public void SetBlockTableRecordId(int row, int column, ObjectId blockId, bool autoFit) => new Cell(this, row, column).BlockTableRecordId = blockId;

    internal CellData Data(int row, int column)
    {
        if (row < 0 || row >= Heights.Count || column < 0 || column >= Widths.Count) throw new Runtime.Exception(ErrorStatus.InvalidIndex, $"eInvalidIndex: no cell {row},{column}");
        return cells.TryGetValue((row, column), out var d) ? d : cells[(row, column)] = new CellData();
    }

    internal override IEnumerable<Point3d> ExtentPoints() => [Position, Position + new Vector3d(Widths.Sum(), -Heights.Sum(), 0)];
    /// <summary>
    /// Only the position moves and the sizes scale here, so rows still run along the X and Y axes
    /// after a rotation. An AutoCAD table also turns its Direction with the matrix.
    /// </summary>
    public override void TransformBy(Matrix3d m)
    {
        double s = m.GetScale();
        Position = m * Position;
        Heights = Heights.Select(h => h * s).ToList(); Widths = Widths.Select(w => w * s).ToList();
    }
    protected override void Deepen()
    {
        Heights = [.. Heights]; Widths = [.. Widths];
        cells = cells.ToDictionary(kv => kv.Key, kv => kv.Value.Copy());
    }

    /// <summary>What the table is drawn with: its grid lines, the cells' texts, and their blocks scaled into the cells.</summary>
    internal IEnumerable<Entity> Placed()
    {
        double width = Widths.Sum(), y = 0;
        for (int r = 0; r <= Heights.Count; r++)
        {
            yield return new Line(Position + new Vector3d(0, -y, 0), Position + new Vector3d(width, -y, 0));
            if (r == Heights.Count) break;
            double x = 0, h = Heights[r];
            for (int c = 0; c <= Widths.Count; c++)
            {
                if (r > 0 || c == 0 || c == Widths.Count) yield return new Line(Position + new Vector3d(x, -y, 0), Position + new Vector3d(x, -y - h, 0));
                if (c == Widths.Count || (r == 0 && c > 0)) break;
                double w = r == 0 ? width : Widths[c];
                if (cells.TryGetValue((r, c), out var d))
                {
                    var center = Position + new Vector3d(x + w / 2, -y - h / 2, 0);
                    if (d.Text != "")
                    {
                        var text = new MText { Contents = d.Text, TextHeight = d.TextHeight > 0 ? d.TextHeight : 2.5 };
                        text.Location = center + new Vector3d(-text.ActualWidth / 2, text.ActualHeight / 2, 0);
                        yield return text;
                    }
                    if (d.Block.Target is BlockTableRecord && new BlockReference(Point3d.Origin, d.Block).Bounds is Extents3d b
                        && b.MaxPoint.X > b.MinPoint.X && b.MaxPoint.Y > b.MinPoint.Y)
                    {
                        double s = 0.8 * Math.Min(w / (b.MaxPoint.X - b.MinPoint.X), h / (b.MaxPoint.Y - b.MinPoint.Y));
                        var mid = b.MinPoint + (b.MaxPoint - b.MinPoint) * 0.5;
                        yield return new BlockReference(center - mid.GetAsVector() * s, d.Block) { ScaleFactors = new Scale3d(s) };
                    }
                }
                x += w;
            }
            y += h;
        }
    }

    // ---- the drawing file: TABLE #H at=x,y,z heights=h,... widths=w,... r0c0="text" r2c0block="NAME" ----
    private static string List(List<double> values) => string.Join(",", values.Select(DrawingFile.N));
    internal static void Write(Entity e, StringBuilder s)
    {
        var t = (Table)e;
        s.Append($" at={DrawingFile.P(t.Position)} heights={List(t.Heights)} widths={List(t.Widths)}");
        foreach (var kv in t.cells.OrderBy(kv => kv.Key))
        {
            if (kv.Value.Text != "") s.Append($" r{kv.Key.Row}c{kv.Key.Column}=").Append(DrawingFile.Q(kv.Value.Text));
            if (kv.Value.Block.Target is BlockTableRecord b) s.Append($" r{kv.Key.Row}c{kv.Key.Column}block=").Append(DrawingFile.Q(b.Name));
        }
    }
    internal static Entity Read(Database db, Func<string, string> get, List<(string Key, string Value)> props)
    {
        double[] Numbers(string k) => (get(k) ?? "").Split([','], StringSplitOptions.RemoveEmptyEntries).Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray();
        var t = new Table { Position = DrawingFile.Pt(get("at") ?? "0,0"), TableStyle = db.Tablestyle };
        t.Heights = [.. Numbers("heights")]; t.Widths = [.. Numbers("widths")];
        foreach (var (key, value) in props)
        {
            var m = Regex.Match(key, @"^r(\d+)c(\d+)(block)?$");
            if (!m.Success || value == null) continue;
            var cell = new Cell(t, int.Parse(m.Groups[1].Value), int.Parse(m.Groups[2].Value));
            if (m.Groups[3].Success) cell.BlockTableRecordId = db.Blocks.Has(value) ? db.Blocks[value] : ObjectId.Null; else cell.TextString = value;
        }
        return t;
    }
}

/// <summary>A block of a table's cells, from row top and column left to row bottom and column right.</summary>
public class CellRange
{
    internal readonly Table table;
    internal readonly int top, left, bottom, right;
    internal CellRange(Table table, int top, int left, int bottom, int right) { this.table = table; this.top = top; this.left = left; this.bottom = bottom; this.right = right; }
    public Cell this[int row, int column] => new(table, row, column);
    private IEnumerable<Table.CellData> All()
    {
        for (int r = top; r <= bottom; r++) for (int c = left; c <= right; c++) yield return table.Data(r, c);
    }
    public CellAlignment Alignment { get => table.Data(top, left).Alignment; set { foreach (var d in All()) d.Alignment = value; } }
    public Color ContentColor { get => table.Data(top, left).Color; set { foreach (var d in All()) d.Color = value; } }
    public double TextHeight { get => table.Data(top, left).TextHeight; set { foreach (var d in All()) d.TextHeight = value; } }
}

/// <summary>One cell: a text, or a block's symbol (setting one clears the other).</summary>
public class Cell : CellRange
{
    internal Cell(Table table, int row, int column) : base(table, row, column, row, column) { table.Data(row, column); }
    public string TextString { get => table.Data(top, left).Text; set { var d = table.Data(top, left); d.Text = value ?? ""; d.Block = ObjectId.Null; } }
    public ObjectId BlockTableRecordId { get => table.Data(top, left).Block; set { var d = table.Data(top, left); d.Block = value; d.Text = ""; } }
}

public class Row : CellRange
{
    internal Row(Table table, int index) : base(table, index, 0, index, table.Widths.Count - 1) { _ = table.Heights[index]; }
    public double Height { get => table.Heights[top]; set => table.Heights[top] = value; }
}

public class Column : CellRange
{
    internal Column(Table table, int index) : base(table, 0, index, table.Heights.Count - 1, index) { _ = table.Widths[index]; }
    public double Width { get => table.Widths[left]; set => table.Widths[left] = value; }
}

public class RowsCollection(Table table) : IEnumerable<Row>
{
    public int Count => table.Heights.Count;
    public Row this[int index] => new(table, index);
    public IEnumerator<Row> GetEnumerator() => Enumerable.Range(0, Count).Select(i => this[i]).GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
}

public class ColumnsCollection(Table table) : IEnumerable<Column>
{
    public int Count => table.Widths.Count;
    public Column this[int index] => new(table, index);
    public IEnumerator<Column> GetEnumerator() => Enumerable.Range(0, Count).Select(i => this[i]).GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
}

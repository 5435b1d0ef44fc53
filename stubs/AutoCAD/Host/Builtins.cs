// Stand-in for AutoCAD: the host's own commands. OPEN FILE / SAVE FILE read and write the stand-in's text
// drawing format; DUMP [ALL] prints the entities (ALL: layers, blocks and the rest too); PNGOUT FILE draws
// model space to a picture; LINE, PLINE, CIRCLE, INSERT and -LAYER make an input drawing as AutoCAD's do.
using System.Drawing;
using System.Drawing.Drawing2D;
using Region = Autodesk.AutoCAD.DatabaseServices.Region;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.Host;

internal static class Builtins
{
    private static readonly Dictionary<string, Action<string>> commands = new(StringComparer.OrdinalIgnoreCase)
    {
        ["OPEN"] = file => Session.OpenDrawing(file),
        ["SAVE"] = file => { var db = Session.Document.Database; db.SaveAs(file == "" ? db.Filename : file, DwgVersion.Current); Session.Document.Name = db.Filename; },
        ["SAVEAS"] = file => { var db = Session.Document.Database; db.SaveAs(file, DwgVersion.Current); Session.Document.Name = db.Filename; },
        ["DUMP"] = arg => Session.Out.Write(DrawingFile.Text(Session.Document.Database, arg.Equals("ALL", StringComparison.OrdinalIgnoreCase))),
        ["PNGOUT"] = Png,
        ["LINE"] = _ => Line(),
        ["PLINE"] = _ => Pline(),
        ["CIRCLE"] = _ => Circle(),
        ["INSERT"] = _ => Insert(),
        ["-INSERT"] = _ => Insert(),
        ["-LAYER"] = _ => Layer(),
    };
    internal static bool Has(string name) => commands.ContainsKey(name);
    internal static void Run(string name, string rest)
    {
        try { commands[name](rest); }
        catch (System.Exception e) { Session.Out.WriteLine($"{name.ToUpperInvariant()} failed: {e.Message}"); }
    }

    private static Editor Ed => Session.Document.Editor;
    private static Database Db => Session.Document.Database;
    private static void Append(Entity e)
    {
        using var tr = Db.TransactionManager.StartTransaction();
        e.SetDatabaseDefaults(Db);
        Db.ModelSpace.AppendEntity(e);
        tr.AddNewlyCreatedDBObject(e, true);
        tr.Commit();
    }

    /// <summary>
    /// Only first and next points are taken; AutoCAD's LINE also offers Close and Undo.
    /// </summary>
    private static void Line()
    {
        var first = Ed.GetPoint("Specify first point: ");
        if (first.Status != PromptStatus.OK) return;
        var last = first.Value;
        while (true)
        {
            var next = Ed.GetPoint(new PromptPointOptions("Specify next point: ") { AllowNone = true, UseBasePoint = true, BasePoint = last });
            if (next.Status != PromptStatus.OK) return;
            Append(new Line(last, next.Value));
            last = next.Value;
        }
    }
    private static void Pline()
    {
        var o = new PromptPointOptions("Specify start point: ");
        var first = Ed.GetPoint(o);
        if (first.Status != PromptStatus.OK) return;
        var pl = new Polyline();
        pl.AddVertexAt(0, new Point2d(first.Value.X, first.Value.Y), 0, 0, 0);
        pl.Elevation = first.Value.Z;
        while (true)
        {
            // Bulge is this host's own keyword and sets the bulge of the segment that starts at
            // the last vertex; AutoCAD's PLINE offers Arc, Halfwidth, Length, Undo and Width
            // instead.
            var next = Ed.GetPoint(new PromptPointOptions("Specify next point or [Close/Bulge]: ", "Close Bulge") { AllowNone = true });
            if (next.Status == PromptStatus.Keyword && next.StringResult == "Close") { pl.Closed = true; break; }
            if (next.Status == PromptStatus.Keyword && next.StringResult == "Bulge")
            {
                var b = Ed.GetDouble("Bulge of the last segment: ");
                if (b.Status == PromptStatus.OK) pl.SetBulgeAt(pl.NumberOfVertices - 1, b.Value);
                continue;
            }
            if (next.Status != PromptStatus.OK) break;
            pl.AddVertexAt(pl.NumberOfVertices, new Point2d(next.Value.X, next.Value.Y), 0, 0, 0);
        }
        if (pl.NumberOfVertices > 1) Append(pl);
    }
    /// <summary>
    /// Only center and radius are asked for; AutoCAD's CIRCLE also offers 3P, 2P, Ttr and a
    /// diameter.
    /// </summary>
    private static void Circle()
    {
        var c = Ed.GetPoint("Specify center point for circle: ");
        if (c.Status != PromptStatus.OK) return;
        var r = Ed.GetDistance(new PromptDistanceOptions("Specify radius of circle: ") { BasePoint = c.Value, UseBasePoint = true });
        if (r.Status == PromptStatus.OK) Append(new Circle(c.Value, Vector3d.ZAxis, r.Value));
    }
    private static void Insert()
    {
        var name = Ed.GetString("Enter block name: ");
        if (name.Status != PromptStatus.OK) return;
        if (!Db.Blocks.Has(name.StringResult)) { Session.Out.WriteLine($"Block \"{name.StringResult}\" not found."); return; }
        var at = Ed.GetPoint("Specify insertion point: ");
        if (at.Status != PromptStatus.OK) return;
        // A single uniform scale factor is asked for, where AutoCAD's -INSERT prompts for X and
        // then Y scale factors.
        var scale = Ed.GetDouble(new PromptDoubleOptions("Enter scale factor <1>: ") { AllowNone = true, UseDefaultValue = true, DefaultValue = 1 });
        var rot = Ed.GetDouble(new PromptDoubleOptions("Specify rotation angle <0>: ") { AllowNone = true, UseDefaultValue = true, DefaultValue = 0 });
        var btr = (BlockTableRecord)Db.Blocks[name.StringResult].Target;
        var br = new BlockReference(at.Value, btr.ObjectId) { ScaleFactors = new Scale3d(scale.Value), Rotation = rot.Value * Math.PI / 180 };
        using var tr = Db.TransactionManager.StartTransaction();
        br.SetDatabaseDefaults(Db);
        Db.ModelSpace.AppendEntity(br);
        tr.AddNewlyCreatedDBObject(br, true);
        foreach (var id in btr)
        {
            if (id.Target is not AttributeDefinition def || def.Constant) continue;
            var value = Ed.GetString(new PromptStringOptions($"{(def.Prompt == "" ? def.Tag : def.Prompt)} <{def.TextString}>: ") { AllowSpaces = true, DefaultValue = def.TextString, UseDefaultValue = true });
            var att = new AttributeReference();
            att.SetAttributeFromBlock(def, br.BlockTransform);
            att.TextString = value.Status == PromptStatus.OK ? value.StringResult : def.TextString;
            br.AttributeCollection.AppendAttribute(att);
            tr.AddNewlyCreatedDBObject(att, true);
        }
        tr.Commit();
    }
    private static void Layer()
    {
        while (true)
        {
            var opt = Ed.GetKeywords(new PromptKeywordOptions("Enter an option [Make/New/Set/Color/OFF/ON/Freeze/Thaw/LOck/Unlock]: ", "Make New Set Color OFF ON Freeze Thaw LOck Unlock") { AllowNone = true });
            if (opt.Status != PromptStatus.OK) return;
            short color = 7;
            if (opt.StringResult == "Color")
            {
                var c = Ed.GetInteger("New color [index]: ");
                if (c.Status != PromptStatus.OK) return;
                color = (short)c.Value;
            }
            // One layer name is read per pass; AutoCAD's -LAYER accepts a comma-separated list.
            var name = Ed.GetString("Enter name of layer(s): ");
            if (name.Status != PromptStatus.OK) return;
            var layers = Db.Layers;
            if (!layers.Has(name.StringResult))
            {
                if (opt.StringResult is not ("Make" or "New")) { Session.Out.WriteLine($"Cannot find layer \"{name.StringResult}\"."); continue; }
                using var t = Db.TransactionManager.StartTransaction();
                layers.Add(new LayerTableRecord { Name = name.StringResult });
                t.Commit();
            }
            var l = (LayerTableRecord)layers[name.StringResult].Target;
            switch (opt.StringResult)
            {
                case "Make": case "Set": Db.Clayer = l.ObjectId; break;
                case "Color": l.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, color); break;
                case "OFF": l.IsOff = true; break;
                case "ON": l.IsOff = false; break;
                // The current layer can be frozen here; AutoCAD refuses to freeze the current
                // layer.
                case "Freeze": l.IsFrozen = true; break;
                case "Thaw": l.IsFrozen = false; break;
                case "LOck": l.IsLocked = true; break;
                case "Unlock": l.IsLocked = false; break;
            }
        }
    }

    /// <summary>Draws model space (visible entities on shown layers; in blocks, none on frozen layers), fitted to a
    /// 1000-pixel picture.</summary>
    private static void Png(string file)
    {
        // Unlike AutoCAD's PNGOUT, nothing is selected and no view is used: every visible
        // model-space entity on a shown layer is fitted into the picture.
        var ents = Db.ModelSpace.Cast<ObjectId>().Select(i => i.Target).OfType<Entity>()
            .Where(e => e.Visible && !(e.LayerId.Target is LayerTableRecord l && (l.IsOff || l.IsFrozen))).ToList();
        var ext = Extents3d.Empty;
        foreach (var e in ents) if (e.Bounds is Extents3d b) ext.AddExtents(b);
        if (ext.IsEmpty) ext = new Extents3d(Point3d.Origin, new Point3d(1, 1, 0));
        double w = Math.Max(ext.MaxPoint.X - ext.MinPoint.X, 1e-6), h = Math.Max(ext.MaxPoint.Y - ext.MinPoint.Y, 1e-6);
        double scale = 900 / Math.Max(w, h);
        int W = (int)(w * scale) + 100, H = (int)(h * scale) + 100;
        using var bmp = new Bitmap(W, H);
        using var g = Graphics.FromImage(bmp);
        g.SmoothingMode = SmoothingMode.AntiAlias;
        g.Clear(System.Drawing.Color.White);
        PointF Map(Point3d p) => new((float)((p.X - ext.MinPoint.X) * scale + 50), (float)(H - 50 - (p.Y - ext.MinPoint.Y) * scale));
        foreach (var e in ents) Draw(g, e, Map, scale);
        bmp.Save(file, System.Drawing.Imaging.ImageFormat.Png);
        Session.Out.WriteLine($"Wrote {file}.");
    }
    private static System.Drawing.Color ColorOf(Entity e)
    {
        var c = e.Color.IsByLayer && e.LayerId.Target is LayerTableRecord l ? l.Color : e.Color;
        var v = c.ColorValue;
        return v.R > 230 && v.G > 230 && v.B > 230 ? System.Drawing.Color.Black : v;
    }
    private static void Draw(Graphics g, Entity e, Func<Point3d, PointF> map, double scale)
    {
        var color = ColorOf(e);
        using var pen = new Pen(color, 1);
        void Run(IEnumerable<Seg> segs)
        {
            var pts = segs.SelectMany(s => s.Sample()).ToList();
            var list = segs.ToList();
            if (list.Count > 0) pts.Add(list[list.Count - 1].End);
            if (pts.Count > 1) g.DrawLines(pen, pts.Select(map).ToArray());
        }
        switch (e)
        {
            case Curve c: Run(c.Segs); break;
            case Hatch or MPolygon or Region:
                {
                    var loops = e switch { Hatch h => h.LoopSegs, MPolygon m => m.LoopSegs, _ => ((Region)e).RingSegs() };
                    using var path = new GraphicsPath(FillMode.Alternate);
                    foreach (var l in loops) { var pts = l.SelectMany(s => s.Sample()).Select(map).ToArray(); if (pts.Length > 2) path.AddPolygon(pts); }
                    using var brush = new SolidBrush(System.Drawing.Color.FromArgb(e is Region ? 40 : 90, color));
                    g.FillPath(brush, path); g.DrawPath(pen, path);
                    break;
                }
            case DBText t:
                {
                    if (t is AttributeReference { Invisible: true }) break;
                    using var font = new Font(FontFamily.GenericSansSerif, (float)Math.Max(1, t.Height * scale), GraphicsUnit.Pixel);
                    var p = map(t.Position);
                    g.DrawString(t.TextString, font, new SolidBrush(color), p.X, p.Y - (float)(t.Height * scale * 1.3));
                    break;
                }
            case MText m:
                {
                    using var font = new Font(FontFamily.GenericSansSerif, (float)Math.Max(1, m.ShownHeight * scale), GraphicsUnit.Pixel);
                    var p = map(m.Location);
                    g.DrawString(m.Text, font, new SolidBrush(color), p.X, p.Y);
                    break;
                }
            case BlockReference br:
                foreach (var part in br.Placed()) if (!(part.LayerId.Target is LayerTableRecord { IsFrozen: true })) Draw(g, part, map, scale);
                foreach (var a in br.Attributes) if (a.Target is AttributeReference ar && !ar.IsErased) Draw(g, ar, map, scale);
                break;
            case Table table: foreach (var part in table.Placed()) Draw(g, part, map, scale); break;
            case DBPoint pt: { var p = map(pt.Position); g.DrawEllipse(pen, p.X - 2, p.Y - 2, 4, 4); break; }
            case Dimension d:
                {
                    var pts = d.ExtentPoints().ToList();
                    if (pts.Count >= 4) { g.DrawLine(pen, map(pts[0]), map(pts[2])); g.DrawLine(pen, map(pts[1]), map(pts[3])); g.DrawLine(pen, map(pts[2]), map(pts[3])); }
                    using var font = new Font(FontFamily.GenericSansSerif, 10, GraphicsUnit.Pixel);
                    if (pts.Count >= 4) { var mid = map(pts[2] + (pts[3] - pts[2]) * 0.5); g.DrawString(d.ShownText, font, new SolidBrush(color), mid); }
                    break;
                }
            default:
                if (e.Bounds is Extents3d b) { var a = map(b.MinPoint); var c2 = map(b.MaxPoint); g.DrawRectangle(pen, Math.Min(a.X, c2.X), Math.Min(a.Y, c2.Y), Math.Abs(c2.X - a.X), Math.Abs(c2.Y - a.Y)); }
                break;
        }
    }
}

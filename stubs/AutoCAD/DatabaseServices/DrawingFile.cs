// Stand-in for AutoCAD's drawing files: the host's own plain text format, one record a line.
//   LAYER "name" color=1 off frozen locked noplot linetype="DASHED" lineweight=30
//   LINETYPE "name" | TEXTSTYLE "name" | DIMSTYLE "name" dimtxt=2.5 | REGAPP "name" | VAR NAME value
//   BLOCK "name" origin=x,y,z ... ENDBLOCK          (entities between are the block's)
//   LINE #2A layer="0" color=256 from=x,y,z to=x,y,z xapp="APP" x1000="text" x1040=1.5 ...
// Entities are LINE, CIRCLE, ARC, LWPOLYLINE (v=x,y[,bulge]), POLYLINE2D, POLYLINE3D, POINT, TEXT, MTEXT,
// ATTDEF, INSERT (followed by its ATTRIB lines), HATCH and MPOLYGON (loop=x,y,bulge;...), REGION (wkt=...),
// DIMENSION, XLINE, RAY, ELLIPSE, SPLINE, LEADER, SOLID, TABLE (heights=, widths=, r0c0="cell text",
// r2c0block="block name"). An entity's thickness, when it has one, follows its geometry (thickness=5). The
// named-object dictionary's own dictionaries keep their Xrecords, after the entities:
//   XRECORD "dictionary" "key" x1="text" x8="layer"
// The DUMP command prints the same lines.
using System.Globalization;
using System.Text;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using NetTopologySuite.IO;

namespace Autodesk.AutoCAD.DatabaseServices;

/// <summary>
/// Converts a Database to and from line-based text records, and back again. Writing starts in Text,
/// which lists variables, layers, the other table records, non-layout blocks with their entities,
/// then model space, then the Xrecords held in the named-object dictionary's sub-dictionaries.
/// Entity writes one line per entity: shared properties, geometry chosen by type, thickness and
/// xdata, then the insert's attributes indented beneath it. Read splits each line with Words, sets
/// table records directly, lets BLOCK and ENDBLOCK switch the block that receives entities, and
/// passes other kinds to Make before applying the shared properties, appending the entity and
/// restoring its handle. ATTRIB lines join the latest INSERT only while no other entity line comes
/// between them, so line order matters. Extra and ExtraReaders let other kinds, such as tables,
/// plug in their own writer and reader.
/// </summary>
internal static class DrawingFile
{
    private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    internal static string N(double d) => d.ToString("0.##########", Inv);
    internal static string P(Point3d p) => $"{N(p.X)},{N(p.Y)},{N(p.Z)}";
    internal static string Q(string s) => "\"" + (s ?? "").Replace("\\", "\\\\").Replace("\"", "\\\"").Replace("\n", "\\n").Replace("\r", "") + "\"";

    /// <summary>
    /// Drawings are saved as these text lines, unlike AutoCAD, whose drawings are binary DWG files.
    /// </summary>
    public static void Write(Database db, string file) => File.WriteAllText(file, Text(db, true));

    /// <summary>The whole drawing (tables and blocks too) or the model space entities only.</summary>
    public static string Text(Database db, bool all)
    {
        var sb = new StringBuilder();
        if (all)
        {
            sb.AppendLine("; drawing of the AutoCAD stand-in");
            foreach (var kv in db.Variables) sb.AppendLine($"VAR {kv.Key} {Q(Convert.ToString(kv.Value, Inv))}");
            foreach (var l in db.Layers.Cast<ObjectId>().Select(i => (LayerTableRecord)i.Target))
                sb.AppendLine($"LAYER {Q(l.Name)} color={Color(l.Color)}{(l.IsOff ? " off" : "")}{(l.IsFrozen ? " frozen" : "")}{(l.IsLocked ? " locked" : "")}{(l.IsPlottable ? "" : " noplot")}" +
                    $"{(l.LinetypeObjectId.Target is LinetypeTableRecord lt ? " linetype=" + Q(lt.Name) : "")} lineweight={(int)l.LineWeight}");
            foreach (var t in db.Linetypes.Cast<ObjectId>().Select(i => (LinetypeTableRecord)i.Target).Skip(3)) sb.AppendLine($"LINETYPE {Q(t.Name)}");
            foreach (var t in db.TextStyles.Cast<ObjectId>().Select(i => (TextStyleTableRecord)i.Target).Skip(1)) sb.AppendLine($"TEXTSTYLE {Q(t.Name)}");
            foreach (var t in db.DimStyles.Cast<ObjectId>().Select(i => (DimStyleTableRecord)i.Target).Skip(1)) sb.AppendLine($"DIMSTYLE {Q(t.Name)} dimtxt={N(t.Dimtxt)} dimasz={N(t.Dimasz)} dimscale={N(t.Dimscale)}");
            foreach (var t in db.RegApps.Cast<ObjectId>().Select(i => (RegAppTableRecord)i.Target).Skip(1)) sb.AppendLine($"REGAPP {Q(t.Name)}");
            foreach (var b in db.Blocks.Cast<ObjectId>().Select(i => (BlockTableRecord)i.Target).Where(b => !b.IsLayout))
            {
                sb.AppendLine($"BLOCK {Q(b.Name)} origin={P(b.Origin)}{string.Concat(b.Parameters.Select(p => " param=" + Q(p.Key + "=" + N(p.Value))))}");
                foreach (var id in b) if (id.Target is Entity e) Entity(sb, e, "  ");
                sb.AppendLine("ENDBLOCK");
            }
        }
        foreach (var id in db.ModelSpace) if (id.Target is Entity e) Entity(sb, e, "");
        if (all)
            foreach (var d in (DBDictionary)db.NamedObjectsDictionaryId.Target)
                if (d.Value.Target is DBDictionary dict)
                    foreach (var r in dict)
                        if (r.Value.Target is Xrecord x) sb.AppendLine($"XRECORD {Q(d.Key)} {Q(r.Key)}{Values(x.Data?.AsArray() ?? [])}");
        return sb.ToString();
    }

    private static string Color(Color c) => c.IsByColor ? $"{c.Red},{c.Green},{c.Blue}" : c.ColorIndex.ToString(Inv);

    internal static void Entity(StringBuilder sb, Entity e, string indent)
    {
        var s = new StringBuilder(indent);
        s.Append(Kind(e)).Append(" #").Append(e.Handle.ToString());
        s.Append(" layer=").Append(Q(e.Layer));
        if (!(e.Color.IsByLayer)) s.Append(" color=").Append(Color(e.Color));
        if (!e.Visible) s.Append(" hidden");
        if (e.Linetype != "ByLayer") s.Append(" linetype=").Append(Q(e.Linetype));
        if (e.LineWeight != LineWeight.ByLayer) s.Append(" lineweight=").Append((int)e.LineWeight);
        if (e.Transparency.IsByAlpha) s.Append(" alpha=").Append(e.Transparency.Alpha);
        switch (e)
        {
            case Line l: s.Append($" from={P(l.StartPoint)} to={P(l.EndPoint)}"); break;
            case Circle c: s.Append($" center={P(c.Center)} radius={N(c.Radius)}"); break;
            case Arc a: s.Append($" center={P(a.Center)} radius={N(a.Radius)} start={N(a.StartAngle)} end={N(a.EndAngle)}"); break;
            case Polyline p:
                s.Append(p.Closed ? " closed" : "").Append(p.Elevation != 0 ? $" elevation={N(p.Elevation)}" : "");
                if (p.ConstantWidth != 0) s.Append($" width={N(p.ConstantWidth)}");
                for (int i = 0; i < p.NumberOfVertices; i++) { var v = p.GetPoint2dAt(i); s.Append($" v={N(v.X)},{N(v.Y)}"); if (p.GetBulgeAt(i) != 0) s.Append($",{N(p.GetBulgeAt(i))}"); }
                break;
            case Polyline2d p2: s.Append(p2.Closed ? " closed" : ""); foreach (var v in p2.verts) s.Append($" v={P(v.Pt)},{N(v.Bulge)}"); break;
            case Polyline3d p3: s.Append(p3.Closed ? " closed" : ""); foreach (var v in p3.verts) s.Append($" v={P(v)}"); break;
            case Spline sp: foreach (var seg in sp.Segs.Take(1)) s.Append($" v={P(seg.Start)}"); foreach (var seg in sp.Segs) s.Append($" v={P(seg.End)}"); break;
            case Leader ld: foreach (var seg in ld.Segs.Take(1)) s.Append($" v={P(seg.Start)}"); foreach (var seg in ld.Segs) s.Append($" v={P(seg.End)}"); break;
            case Ray r: s.Append($" base={P(r.BasePoint)} dir={P(r.UnitDir.GetAsPoint())}"); break;
            case Xline x: s.Append($" base={P(x.BasePoint)} dir={P(x.UnitDir.GetAsPoint())}"); break;
            case Ellipse el: s.Append($" center={P(el.Center)} major={P(el.MajorAxis.GetAsPoint())} ratio={N(el.RadiusRatio)} start={N(el.StartAngle)} end={N(el.EndAngle)}"); break;
            case DBPoint pt: s.Append($" at={P(pt.Position)}"); break;
            case AttributeDefinition ad: Text(s, ad); s.Append($" tag={Q(ad.Tag)} prompt={Q(ad.Prompt)}{(ad.Invisible ? " invisible" : "")}{(ad.Constant ? " constant" : "")}"); break;
            case AttributeReference ar: Text(s, ar); s.Append($" tag={Q(ar.Tag)}{(ar.Invisible ? " invisible" : "")}"); break;
            case DBText t: Text(s, t); break;
            case MText m: s.Append($" text={Q(m.Contents)} at={P(m.Location)} height={N(m.TextHeight)} width={N(m.Width)} rotation={N(m.Rotation)} attach={(int)m.Attachment}"); break;
            case BlockReference br:
                s.Append($" block={Q(br.Name)} at={P(br.Position)} rotation={N(br.Rotation)} scale={N(br.ScaleFactors.X)},{N(br.ScaleFactors.Y)},{N(br.ScaleFactors.Z)}");
                if (br.IsDynamicBlock) foreach (var dp in br.DynamicBlockReferencePropertyCollection) s.Append(" dyn=").Append(Q(dp.PropertyName + "=" + Convert.ToString(dp.Value, Inv)));
                break;
            case Hatch h:
                s.Append($" pattern={Q(h.PatternName)} scale={N(h.PatternScale)} angle={N(h.PatternAngle)} area={N(h.Area)}");
                foreach (var loop in h.LoopSegs) s.Append(" loop=").Append(Loop(loop));
                break;
            case MPolygon mp:
                s.Append($" pattern={Q(mp.PatternName)} area={N(mp.Area)}");
                foreach (var loop in mp.LoopSegs) s.Append(" loop=").Append(Loop(loop));
                break;
            case Region rg: s.Append($" area={N(rg.Area)} elevation={N(rg.Elevation)} wkt={Q(new WKTWriter().Write(rg.Geom))}"); break;
            case AlignedDimension d: s.Append($" kind=aligned p1={P(d.XLine1Point)} p2={P(d.XLine2Point)} dimline={P(d.DimLinePoint)} text={Q(d.DimensionText)} measurement={N(d.Measurement)}"); break;
            case RotatedDimension d: s.Append($" kind=rotated rotation={N(d.Rotation)} p1={P(d.XLine1Point)} p2={P(d.XLine2Point)} dimline={P(d.DimLinePoint)} text={Q(d.DimensionText)} measurement={N(d.Measurement)}"); break;
            case Solid so: s.Append($" p={P(so.GetPointAt(0))} p={P(so.GetPointAt(1))} p={P(so.GetPointAt(2))} p={P(so.GetPointAt(3))}"); break;
            default: if (Extra.TryGetValue(e.GetType(), out var w)) w(e, s); break;
        }
        var thickness = e switch { Curve c => c.Thickness, DBPoint pt => pt.Thickness, DBText t => t.Thickness, Solid so => so.Thickness, _ => 0 };
        if (thickness != 0) s.Append(" thickness=").Append(N(thickness));
        foreach (var (app, values) in e.xdata) s.Append(" xapp=").Append(Q(app)).Append(Values(values));
        sb.AppendLine(s.ToString());
        if (e is BlockReference b) foreach (var a in b.Attributes) if (a.Target is AttributeReference att && !att.IsErased) Entity(sb, att, indent + "  ");
    }
    private static string Values(IEnumerable<TypedValue> values) =>
        string.Concat(values.Select(tv => $" x{tv.TypeCode}={(tv.Value is Point3d xp ? P(xp) : Q(Convert.ToString(tv.Value, Inv)))}"));
    /// <summary>Writers of entity kinds added by other files of the stand-in (tables).</summary>
    internal static readonly Dictionary<Type, Action<Entity, StringBuilder>> Extra = new() { [typeof(Table)] = Table.Write };

    private static void Text(StringBuilder s, DBText t) =>
        s.Append($" text={Q(t.TextString)} at={P(t.Position)} height={N(t.Height)} rotation={N(t.Rotation)}{(t.IsDefaultAlignment ? "" : $" justify={(int)t.Justify} align={P(t.AlignmentPoint)}")}");
    private static string Loop(List<Seg> loop) => string.Join(";", loop.Select(g => $"{N(g.Start.X)},{N(g.Start.Y)}{(g is ArcSeg a ? "," + N(a.Bulge) : "")}"));
    private static Point3d GetAsPoint(this Vector3d v) => new(v.X, v.Y, v.Z);

    internal static string Kind(Entity e) => e switch
    {
        Line => "LINE", Circle => "CIRCLE", Arc => "ARC", Polyline => "LWPOLYLINE", Polyline2d => "POLYLINE2D", Polyline3d => "POLYLINE3D",
        DBPoint => "POINT", AttributeDefinition => "ATTDEF", AttributeReference => "ATTRIB", DBText => "TEXT", MText => "MTEXT",
        BlockReference => "INSERT", Hatch => "HATCH", MPolygon => "MPOLYGON", Region => "REGION", Dimension => "DIMENSION",
        Xline => "XLINE", Ray => "RAY", Ellipse => "ELLIPSE", Spline => "SPLINE", Leader => "LEADER", Solid => "SOLID",
        _ => e.GetType().Name.ToUpperInvariant(),
    };

    // ---- reading ----
    /// <summary>Splits a record into its words: bare words, quoted strings, key=value pairs.</summary>
    internal static List<(string Key, string Value)> Words(string line)
    {
        var result = new List<(string, string)>(); int i = 0;
        while (i < line.Length)
        {
            while (i < line.Length && char.IsWhiteSpace(line[i])) i++;
            if (i >= line.Length) break;
            string key = null;
            int start = i;
            if (line[i] != '"')
            {
                while (i < line.Length && !char.IsWhiteSpace(line[i]) && line[i] != '=') i++;
                if (i < line.Length && line[i] == '=') { key = line.Substring(start, i - start); i++; }
                else { result.Add((line.Substring(start, i - start), null)); continue; }
            }
            var sb = new StringBuilder();
            if (i < line.Length && line[i] == '"')
            {
                i++;
                while (i < line.Length && line[i] != '"')
                {
                    if (line[i] == '\\' && i + 1 < line.Length) { i++; sb.Append(line[i] == 'n' ? '\n' : line[i]); }
                    else sb.Append(line[i]);
                    i++;
                }
                i++;
            }
            else { while (i < line.Length && !char.IsWhiteSpace(line[i])) sb.Append(line[i++]); }
            result.Add((key ?? sb.ToString(), key == null ? null : sb.ToString()));
        }
        return result;
    }
    internal static Point3d Pt(string v) { var p = v.Split(',').Select(x => double.Parse(x, Inv)).ToArray(); return new Point3d(p[0], p[1], p.Length > 2 ? p[2] : 0); }
    private static double D(string v) => double.Parse(v, Inv);

    public static void Read(Database db, string file)
    {
        BlockTableRecord target = db.ModelSpace; BlockReference lastInsert = null;
        foreach (var raw in File.ReadAllLines(file))
        {
            var line = raw.Trim();
            if (line.Length == 0 || line.StartsWith(";")) continue;
            var w = Words(line);
            string kind = w[0].Key.ToUpperInvariant(), name = w.Count > 1 && w[1].Value == null ? w[1].Key : null;
            var props = w.Skip(1).ToList();
            string Get(string k) => props.FirstOrDefault(p => p.Key == k).Value;
            bool Has(string k) => props.Any(p => p.Key == k && p.Value == null);
            switch (kind)
            {
                case "VAR": db.Variables[name] = w[2].Key; continue;
                case "LAYER":
                    {
                        var l = db.Layers.Find(name) as LayerTableRecord;
                        if (l == null) { l = new LayerTableRecord { Name = name }; db.Layers.Add(l); }
                        if (Get("color") is string c) l.Color = ParseColor(c);
                        l.IsOff = Has("off"); l.IsFrozen = Has("frozen"); l.IsLocked = Has("locked"); l.IsPlottable = !Has("noplot");
                        if (Get("linetype") is string lt) { db.LoadLineTypeFile(lt, "acad.lin"); l.LinetypeObjectId = db.Linetypes[lt]; }
                        if (Get("lineweight") is string lw) l.LineWeight = (LineWeight)int.Parse(lw, Inv);
                        continue;
                    }
                case "LINETYPE": db.LoadLineTypeFile(name, "acad.lin"); continue;
                case "TEXTSTYLE": if (!db.TextStyles.Has(name)) db.TextStyles.Add(new TextStyleTableRecord { Name = name }); continue;
                case "DIMSTYLE":
                    {
                        if (!db.DimStyles.Has(name)) db.DimStyles.Add(new DimStyleTableRecord { Name = name });
                        var d = (DimStyleTableRecord)db.DimStyles[name].Target;
                        if (Get("dimtxt") is string t) d.Dimtxt = D(t);
                        if (Get("dimasz") is string a) d.Dimasz = D(a);
                        if (Get("dimscale") is string sc) d.Dimscale = D(sc);
                        continue;
                    }
                case "REGAPP": if (!db.RegApps.Has(name)) db.RegApps.Add(new RegAppTableRecord { Name = name }); continue;
                case "BLOCK":
                    target = db.Blocks.Find(name) as BlockTableRecord;
                    if (target == null) { target = new BlockTableRecord { Name = name }; db.Blocks.Add(target); }
                    if (Get("origin") is string o) target.Origin = Pt(o);
                    foreach (var (_, p) in props.Where(p => p.Key == "param")) target.Parameters[p.Split('=')[0]] = D(p.Split('=')[1]);
                    continue;
                case "ENDBLOCK": target = db.ModelSpace; continue;
                case "XRECORD":
                    {
                        var nod = (DBDictionary)db.NamedObjectsDictionaryId.Target;
                        if (!nod.Contains(name)) nod.SetAt(name, new DBDictionary());
                        ((DBDictionary)nod.GetAt(name).Target).SetAt(w[2].Key, new Xrecord { Data = new ResultBuffer([.. Values(props, db)]) });
                        continue;
                    }
            }
            var e = Make(db, kind, Get, Has, props);
            if (e == null) continue;
            if (Get("layer") is string layer)
            {
                if (!db.Layers.Has(layer)) db.Layers.Add(new LayerTableRecord { Name = layer });
                e.db = db; e.Layer = layer; e.db = null;
            }
            if (Get("color") is string col) e.Color = ParseColor(col);
            e.Visible = !Has("hidden");
            if (Get("linetype") is string elt) e.Linetype = elt;
            if (Get("lineweight") is string elw) e.LineWeight = (LineWeight)int.Parse(elw, Inv);
            if (Get("alpha") is string al) e.Transparency = new Transparency(byte.Parse(al, Inv));
            if (Get("thickness") is string th)
                switch (e) { case Curve c: c.Thickness = D(th); break; case DBPoint pt: pt.Thickness = D(th); break; case DBText t: t.Thickness = D(th); break; case Solid so: so.Thickness = D(th); break; }
            ReadXData(e, props, db);
            ObjectId id;
            if (e is AttributeReference ar && lastInsert != null) id = lastInsert.AttributeCollection.AppendAttribute(ar);
            else id = target.AppendEntity(e);
            if (e is BlockReference br) lastInsert = br; else if (e is not AttributeReference) lastInsert = null;
            if (props.FirstOrDefault(p => p.Key.StartsWith("#")).Key is string h) Rehandle(db, e, Handle.Parse(h.Substring(1)).Value);
        }
    }
    /// <summary>Gives an entity the handle the file names, when that handle is free.</summary>
    private static void Rehandle(Database db, DBObject o, long h)
    {
        // When the file's handle is already taken, the entity keeps the handle it got on append;
        // AutoCAD keeps every handle a drawing holds when it reads that drawing.
        if (db.Objects.ContainsKey(h)) return;
        db.Objects.Remove(o.handle); o.handle = h; db.Objects[h] = o; db.ReserveHandle(h);
    }
    private static void ReadXData(Entity e, List<(string Key, string Value)> props, Database db)
    {
        var values = Values(props, db);
        if (values.Count > 0) e.xdata = Group(values);
    }
    /// <summary>The typed values of a record's xapp= and xCODE= words.</summary>
    private static List<TypedValue> Values(List<(string Key, string Value)> props, Database db)
    {
        var values = new List<TypedValue>();
        foreach (var (k, v) in props)
        {
            if (k == "xapp")
            {
                if (!db.RegApps.Has(v)) db.RegApps.Add(new RegAppTableRecord { Name = v });
                values.Add(new TypedValue(1001, v));
            }
            else if (k.Length > 1 && k[0] == 'x' && short.TryParse(k.Substring(1), out var code) && v != null)
                values.Add(new TypedValue(code, code switch
                {
                    >= 1010 and < 1040 => Pt(v),
                    >= 1040 and < 1060 => D(v),
                    1070 => short.Parse(v, Inv),
                    1071 => int.Parse(v, Inv),
                    _ => v,
                }));
        }
        return values;
    }
    private static List<(string, List<TypedValue>)> Group(List<TypedValue> values)
    {
        var result = new List<(string, List<TypedValue>)>();
        foreach (var v in values) if (v.TypeCode == 1001) result.Add(((string)v.Value, [])); else result[result.Count - 1].Item2.Add(v);
        return result;
    }
    internal static Color ParseColor(string c) => c.Contains(',')
        ? Colors.Color.FromRgb(byte.Parse(c.Split(',')[0], Inv), byte.Parse(c.Split(',')[1], Inv), byte.Parse(c.Split(',')[2], Inv))
        : Colors.Color.FromColorIndex(ColorMethod.ByAci, short.Parse(c, Inv));

    /// <summary>Readers of entity kinds added by other files of the stand-in (tables).</summary>
    internal static readonly Dictionary<string, Func<Database, Func<string, string>, List<(string Key, string Value)>, Entity>> ExtraReaders = new() { ["TABLE"] = Table.Read };

    private static Entity Make(Database db, string kind, Func<string, string> get, Func<string, bool> has, List<(string Key, string Value)> props)
    {
        IEnumerable<string> All(string k) => props.Where(p => p.Key == k).Select(p => p.Value);
        void TextProps(DBText t)
        {
            t.TextString = get("text") ?? ""; t.Position = Pt(get("at") ?? "0,0"); t.Height = D(get("height") ?? "2.5"); t.Rotation = D(get("rotation") ?? "0");
            if (get("justify") is string j) { t.Justify = (AttachmentPoint)int.Parse(j, Inv); t.AlignmentPoint = Pt(get("align") ?? get("at")); }
        }
        switch (kind)
        {
            case "LINE": return new Line(Pt(get("from")), Pt(get("to")));
            case "CIRCLE": return new Circle(Pt(get("center")), Vector3d.ZAxis, D(get("radius")));
            case "ARC": return new Arc(Pt(get("center")), D(get("radius")), D(get("start")), D(get("end")));
            case "LWPOLYLINE":
                {
                    var p = new Polyline { Elevation = D(get("elevation") ?? "0") };
                    foreach (var v in All("v")) { var n = v.Split(',').Select(x => D(x)).ToArray(); p.AddVertexAt(p.NumberOfVertices, new Point2d(n[0], n[1]), n.Length > 2 ? n[2] : 0, 0, 0); }
                    p.Closed = has("closed");
                    if (get("width") is string cw) p.ConstantWidth = D(cw);
                    return p;
                }
            case "POLYLINE2D":
                {
                    var pts = new Point3dCollection(); var bulges = new DoubleCollection();
                    foreach (var v in All("v")) { var n = v.Split(',').Select(x => D(x)).ToArray(); pts.Add(new Point3d(n[0], n[1], n[2])); bulges.Add(n.Length > 3 ? n[3] : 0); }
                    return new Polyline2d(Poly2dType.SimplePoly, pts, pts.Count > 0 ? pts[0].Z : 0, has("closed"), 0, 0, bulges);
                }
            case "POLYLINE3D": return new Polyline3d(Poly3dType.SimplePoly, new Point3dCollection(All("v").Select(Pt).ToArray()), has("closed"));
            case "SPLINE": return new Spline(All("v").Select(Pt).ToArray());
            case "LEADER": { var l = new Leader(); foreach (var v in All("v")) l.AppendVertex(Pt(v)); return l; }
            case "RAY": return new Ray { BasePoint = Pt(get("base")), UnitDir = Pt(get("dir")).GetAsVector() };
            case "XLINE": return new Xline { BasePoint = Pt(get("base")), UnitDir = Pt(get("dir")).GetAsVector() };
            case "ELLIPSE": return new Ellipse(Pt(get("center")), Vector3d.ZAxis, Pt(get("major")).GetAsVector(), D(get("ratio")), D(get("start")), D(get("end")));
            case "POINT": return new DBPoint(Pt(get("at")));
            case "TEXT": { var t = new DBText(); TextProps(t); return t; }
            case "ATTDEF": { var t = new AttributeDefinition { Tag = get("tag") ?? "", Prompt = get("prompt") ?? "", Invisible = has("invisible"), Constant = has("constant") }; TextProps(t); return t; }
            case "ATTRIB": { var t = new AttributeReference { Tag = get("tag") ?? "", Invisible = has("invisible") }; TextProps(t); return t; }
            case "MTEXT":
                return new MText { Contents = get("text") ?? "", Location = Pt(get("at") ?? "0,0"), TextHeight = D(get("height") ?? "2.5"), Width = D(get("width") ?? "0"), Rotation = D(get("rotation") ?? "0"), Attachment = (AttachmentPoint)int.Parse(get("attach") ?? "1", Inv) };
            case "INSERT":
                {
                    var s = (get("scale") ?? "1,1,1").Split(',').Select(x => D(x)).ToArray();
                    var insert = new BlockReference(Pt(get("at")), db.Blocks[get("block")]) { Rotation = D(get("rotation") ?? "0"), ScaleFactors = new Scale3d(s[0], s.Length > 1 ? s[1] : s[0], s.Length > 2 ? s[2] : s[0]) };
                    foreach (var dp in All("dyn")) insert.DynamicBlockReferencePropertyCollection.First(p => p.PropertyName == dp.Split('=')[0]).Value = D(dp.Split('=')[1]);
                    return insert;
                }
            case "HATCH":
            case "MPOLYGON":
                {
                    var loops = All("loop").Select(l => l.Split(';').Select(v => v.Split(',').Select(x => D(x)).ToArray()).ToList()).ToList();
                    if (kind == "HATCH")
                    {
                        var h = new Hatch(); h.SetHatchPattern(HatchPatternType.PreDefined, get("pattern") ?? "SOLID");
                        h.PatternScale = D(get("scale") ?? "1"); h.PatternAngle = D(get("angle") ?? "0");
                        foreach (var l in loops) { var lp = new HatchLoop(HatchLoopTypes.Polyline); foreach (var v in l) lp.Polyline.Add(new BulgeVertex(new Point2d(v[0], v[1]), v.Length > 2 ? v[2] : 0)); h.AppendLoop(lp); }
                        return h;
                    }
                    var m = new MPolygon(); m.SetPattern(HatchPatternType.PreDefined, get("pattern") ?? "SOLID");
                    foreach (var l in loops) { var ml = new MPolygonLoop(); foreach (var v in l) ml.Add(new BulgeVertex(new Point2d(v[0], v[1]), v.Length > 2 ? v[2] : 0)); m.AppendMPolygonLoop(ml, false, 0); }
                    return m;
                }
            case "REGION": return new Region(new WKTReader().Read(get("wkt")), D(get("elevation") ?? "0"));
            case "DIMENSION":
                return get("kind") == "rotated"
                    ? new RotatedDimension(D(get("rotation")), Pt(get("p1")), Pt(get("p2")), Pt(get("dimline")), get("text"), ObjectId.Null)
                    : new AlignedDimension(Pt(get("p1")), Pt(get("p2")), Pt(get("dimline")), get("text"), ObjectId.Null);
            case "SOLID": { var ps = All("p").Select(Pt).ToArray(); return new Solid(ps[0], ps[1], ps[2], ps[3]); }
        }
        return ExtraReaders.TryGetValue(kind, out var r) ? r(db, get, props) : null;
    }

}

/*
 * Builds beam objects in the drawing from user input: a two-point centerline, a two-corner
 * rectangle, or a selection of existing lines and two-vertex polylines. BeamDefiner runs the
 * prompts and hands each resulting centerline polyline to BeamFactory. BeamFactory asks for a
 * width when the polyline carries none, adds the polylines to the current space on the beam layer,
 * then asks for the depth and stores width and depth as extended data. BeamSelector turns a
 * filtered selection into new two-vertex polylines. Choosing the optional Show form keyword at a
 * prompt ends the sequence with a null result and sets ShowForm for the caller to act on.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace GardaVik.Beam
{
    /// <summary>
    /// Entry point for the three ways of defining a beam; ShowForm is reset at the start of each
    /// Define or Select call, so it only reflects the latest prompt sequence.
    /// </summary>
    public class BeamDefiner
    {
        public bool ShowForm { get; protected set; }
        private Unit _unit;
        private BeamFactory _factory;
        /// <summary>
        /// Controls whether the Show form keyword is offered at all; ShowForm can only become true
        /// when this is set.
        /// </summary>
        private readonly bool enableShowForm;

        /// <summary>
        /// A width or height of -1 tells BeamFactory to fall back on the last value saved in the
        /// user settings for the current unit system.
        /// </summary>
        public BeamDefiner(Unit unit, double defaultWidth = -1, double defaultHeight = -1, bool showForm = false)
        {
            this._unit = unit;
            this._factory = new BeamFactory(unit, defaultWidth, defaultHeight);
            this.ShowForm = false;
            this.enableShowForm = showForm;
        }
        /// <summary>
        /// Returns the two-point centerline, already added to the drawing with beam data, or null
        /// on cancel or on the form keyword; stringResult is L, or R when the user switches to the
        /// rectangle mode.
        /// </summary>
        public Polyline DefineLinearBeam(out string stringResult)
        {
            stringResult = "L";
            ShowForm = false;
            var ed = AcadApp.DocumentManager.MdiActiveDocument.Editor;
            var ppo = new PromptPointOptions("\nSpecify beam centerline star point");
            ppo.Keywords.Add("Rectangular beam");
            if (enableShowForm) ppo.Keywords.Add("Show form");
            ppo.AppendKeywordsToMessage = true;
            ppo.Keywords[0].Visible = true;
            if (enableShowForm) ppo.Keywords[1].Visible = true;
            var ppr = ed.GetPoint(ppo);
            // A keyword leads either to the rectangle mode, which then sets stringResult itself,
            // or to the form request, which leaves nothing in the drawing.
            if (ppr.Status == PromptStatus.Keyword)
            {
                if (ppr.StringResult == "Rectangular")
                {
                    return DefineRectangularBeam(out stringResult);
                }
                else
                {
                    ShowForm = true;
                    return null;
                }
            }
            if (ppr.Status != PromptStatus.OK)
                return null;

            // The polyline is not yet in the database, so it is disposed here when the second
            // point is cancelled.
            var line = new Polyline();
            line.AddVertexAt(0, ppr.Value.Convert2d(), 0.0, 0.0, 0.0);
            ppo = new PromptPointOptions("\nSpecify beam center line end point");
            // The rubber-band line from the start point previews the beam centerline while the end
            // point is picked.
            ppo.UseBasePoint = true;
            ppo.UseDashedLine = true;
            ppo.BasePoint = ppr.Value;
            ppr = ed.GetPoint(ppo);
            if (ppr.Status != PromptStatus.OK)
            {
                line.Dispose();
                return null;
            }
            line.AddVertexAt(1, ppr.Value.Convert2d(), 0.0, 0.0, 0.0);
            // No width is set on this polyline, so the factory prompts for it.
            _factory.CreateRawBeams(line);
            return line;
        }

        /// <summary>
        /// Turns an axis-aligned rectangle into a centerline polyline running along its long side,
        /// with the short side as its constant width; choosing the Linear keyword delegates to
        /// DefineLinearBeam.
        /// </summary>
        public Polyline DefineRectangularBeam(out string stringResult)
        {
            ShowForm = false;
            stringResult = "R";
            var ed = AcadApp.DocumentManager.MdiActiveDocument.Editor;
            var ppo = new PromptPointOptions("\nEnter beam first corner or");
            ppo.Keywords.Add("Linear beam");
            if (enableShowForm) ppo.Keywords.Add("Show form");
            ppo.AppendKeywordsToMessage = true;
            ppo.Keywords[0].Visible = true;
            if (enableShowForm) ppo.Keywords[1].Visible = true;
            var ppr = ed.GetPoint(ppo);
            if (ppr.Status == PromptStatus.Keyword)
            {
                if (ppr.StringResult == "Linear")
                {
                    return DefineLinearBeam(out stringResult);
                }
                else
                {
                    ShowForm = true;
                    return null;
                }
            }
            if (ppr.Status != PromptStatus.OK)
                return null;
            var point = ppr.Value;
            var pco = new PromptCornerOptions("\nEnter beam second corner: ", point);
            pco.UseDashedLine = true;
            var pcr = ed.GetCorner(pco);
            if (pcr.Status != PromptStatus.OK)
                return null;
            var end = pcr.Value;

            // Normalizing the corners makes vertex 0 the lower-left one whatever the pick order,
            // so segment 0 is the bottom edge and segment 1 the right edge.
            var minX = point.X < end.X ? point.X : end.X;
            var minY = point.Y < end.Y ? point.Y : end.Y;
            var maxX = point.X > end.X ? point.X : end.X;
            var maxY = point.Y > end.Y ? point.Y : end.Y;

            var minPoint=new Point2d(minX, minY);
            var maxPoint=new Point2d(maxX, maxY);
            var pLine = new Polyline();
            pLine.AddVertexAt(0, minPoint, 0.0, 0.0, 0.0);
            pLine.AddVertexAt(1, new Point2d(maxPoint.X, minPoint.Y), 0.0, 0.0, 0.0);
            pLine.AddVertexAt(2, maxPoint, 0.0, 0.0, 0.0);
            pLine.AddVertexAt(3, new Point2d(minPoint.X, maxPoint.Y), 0.0, 0.0, 0.0);
            pLine.Closed = true;
            // Picks the shorter of the bottom and right edges, taking the right one on a tie.
            // Example: corners (0,0) and (10,2) give lengths 10 and 2, so index is 1 and width is
            // 2; mid1 at parameter 1.5 is (10,1) and mid2 at 3.5 is (0,1).
            var index = pLine.GetLineSegmentAt(0).Length < pLine.GetLineSegmentAt(1).Length ? 0 : 1;
            var width = pLine.GetLineSegmentAt(index).Length;
            // Parameter index+2 lies on the edge opposite the chosen one, so the two midpoints
            // span the long axis of the rectangle.
            var mid1 = pLine.GetPointAtParameter(index + 0.5);
            var mid2 = pLine.GetPointAtParameter(2 + index + 0.5);
            var line = new Polyline();
            line.AddVertexAt(0, mid1.Convert2d(), 0.0, 0.0, 0.0);
            line.AddVertexAt(1, mid2.Convert2d(), 0.0, 0.0, 0.0);
            // Setting the width here lets the factory take it from the polyline instead of
            // prompting for it.
            line.ConstantWidth = width;
            _factory.CreateRawBeams(line);
            return line;
        }

        /// <summary>
        /// Returns new two-vertex polylines built from the selection, already added with beam data,
        /// or null when nothing usable was selected or the form was requested; the selected source
        /// entities themselves are left unchanged.
        /// </summary>
        public List<Polyline> SelectBeam()
        {
            ShowForm = false;
            var polylines= BeamSelector.SelectRawBeams(enableShowForm, out bool show);
            ShowForm=show;
            if (polylines != null && polylines.Count > 0)
            {
                _factory.CreateRawBeams(polylines.ToArray());
            }
            return polylines;
        }
    }

    /// <summary>
    /// Adds centerline polylines to the drawing as beams in the order width, append, depth,
    /// extended data; a cancelled depth undoes the append.
    /// </summary>
    internal class BeamFactory
    {
        private Unit _unit;
        private double _defaultWidth;
        private double _defaultHeight;

        public BeamFactory(Unit unit, double defaultWidth, double defaultHeight)
        {
            this._unit = unit;
            this._defaultWidth = defaultWidth;
            this._defaultHeight = defaultHeight;
        }

        /// <summary>
        /// All polylines share one width, taken from the first polyline if it has one and prompted
        /// for otherwise; a null width stops before anything is added.
        /// </summary>
        public void CreateRawBeams(params Polyline[] polylines)
        {
            if (polylines == null || polylines.Length == 0) return;
            double? width = 0;
            if (polylines[0].HasWidth)
            {
                width = polylines[0].ConstantWidth;
            }
            else
            {
                width = GetBeamWidth();
            }
            if (width == null) return;

            // Appending comes before the depth prompt and the extended data because the objects
            // need an ObjectId in the database.
            AppendPolylines(width.Value, polylines);

            var depth = GetBeamHeigth();
            if (depth == null)
            {
                // Cancelling the depth erases the polylines just added, so no beam without data is
                // left behind.
                RemovePolylines(polylines);
                return;
            }

            AssignBeamXdata(width.Value, depth.Value, polylines);
        }

        /// <summary>
        /// Writes width, depth and empty placeholder fields under the BeamRuleApp application name,
        /// in one transaction for all polylines.
        /// </summary>
        private void AssignBeamXdata(double width, double depth, params Polyline[] polylines)
        {
            using (var trans = AcadApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                foreach (var polyline in polylines)
                {
                    // The width and depth are formatted with ToString(), so they follow the
                    // current culture's number format.
                    var xdata = new Dictionary<string, string>()
                    {
                        { "width",width.ToString() },
                        { "depth",depth.ToString() },
                        { "type",""},
                        { "avalue",""},
                        { "NFPA Reference","" },
                    };

                    // Opens the polyline for write through the transaction before the data is set;
                    // the returned object is not kept.
                    trans.GetObject(polyline.ObjectId, OpenMode.ForWrite);
                    XDataUtil.SetXdata(trans, polyline, "BeamRuleApp", xdata);
                }
                trans.Commit();
            }
        }

        /// <summary>
        /// Uses a string prompt rather than a number prompt, so the entry is parsed with
        /// double.TryParse; any entry that does not parse returns null and cancels the beam.
        /// </summary>
        private double? GetBeamWidth()
        {
            var ed = AcadApp.DocumentManager.MdiActiveDocument.Editor;
            var pso = new PromptStringOptions(string.Empty);
            double defaultWidth = _defaultWidth;
            // The -1 value from the constructor means the last remembered width for the unit
            // system is offered as the default.
            if (defaultWidth == -1 && _unit == Unit.Metric) defaultWidth = Properties.Settings.Default.BeamWidthMetric;
            else if (defaultWidth == -1 && _unit == Unit.Imperial) defaultWidth = Properties.Settings.Default.BeamWidthImperial;

            var unitStr = string.Empty;
            switch (_unit)
            {
                case Unit.Metric:
                    unitStr = "(mm)";
                    // The default is shown with one decimal in millimetres and two in inches, so
                    // 300 becomes 300.0 and 12 becomes 12.00.
                    pso.DefaultValue = defaultWidth.ToString("0.0");
                    break;
                case Unit.Imperial:
                    unitStr = "(in.)";
                    pso.DefaultValue = defaultWidth.ToString("0.00");
                    break;
            }
            pso.Message = "\nBeam width " + unitStr;
            var width = ed.GetString(pso);
            if (!double.TryParse(width.StringResult, out double widthValue))
                return null;
            // The accepted value is saved to the settings, so it becomes the default next time
            // when no explicit default is given.
            if (_unit == Unit.Imperial) //remember last value
                Properties.Settings.Default.BeamWidthImperial = widthValue;
            else
                Properties.Settings.Default.BeamWidthMetric = widthValue;
            Properties.Settings.Default.Save();
            return widthValue;
        }
        /// <summary>
        /// Same flow as GetBeamWidth, but for the depth, with its own settings entries.
        /// </summary>
        private double? GetBeamHeigth()
        {
            var ed = AcadApp.DocumentManager.MdiActiveDocument.Editor;
            var pso = new PromptStringOptions(string.Empty);
            double defaultHeight = _defaultHeight;
            if (defaultHeight == -1 && _unit == Unit.Metric) defaultHeight = Properties.Settings.Default.BeamHeightMetric;
            else if (defaultHeight == -1 && _unit == Unit.Imperial) defaultHeight = Properties.Settings.Default.BeamHeightImperial;

            var unitStr = string.Empty;
            switch (_unit)
            {
                case Unit.Metric:
                    unitStr = "(mm)";
                    pso.DefaultValue = defaultHeight.ToString("0.0");
                    break;
                case Unit.Imperial:
                    unitStr = "(in.)";
                    pso.DefaultValue = defaultHeight.ToString("0.00");
                    break;
            }
            pso.Message = "\nBeam heigth " + unitStr;
            var heigth = ed.GetString(pso);
            double heigthValue;
            if (!double.TryParse(heigth.StringResult, out heigthValue))
                return null;
            if (_unit == Unit.Imperial) //remember last value
                Properties.Settings.Default.BeamHeightImperial = heigthValue;
            else
                Properties.Settings.Default.BeamHeightMetric = heigthValue;
            Properties.Settings.Default.Save();
            return heigthValue;
        }

        /// <summary>
        /// Puts each polyline in the current space on the Beam layer with 70 transparency, and
        /// applies the shared width to every one.
        /// </summary>
        private static void AppendPolylines(double width, params Polyline[] polylines)
        {
            var db = AcadApp.DocumentManager.MdiActiveDocument.Database;
            using (var trans = db.TransactionManager.StartTransaction())
            {
                var btr = (BlockTableRecord)trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite);
                foreach (var polyline in polylines)
                {
                    polyline.Layer = NSVLayers.Beam.ToString();
                    polyline.ColorIndex = 256; //LayerColor
                    polyline.Transparency = new Autodesk.AutoCAD.Colors.Transparency(70);
                    polyline.ConstantWidth = width;
                    btr.AppendEntity(polyline);
                    trans.AddNewlyCreatedDBObject(polyline, true);
                }
                trans.Commit();
            }
            // Queues a graphics update so the newly added beams are redrawn while the depth prompt
            // follows.
            db.TransactionManager.QueueForGraphicsFlush();
        }

        /// <summary>
        /// Erases polylines that were appended earlier in the same CreateRawBeams call.
        /// </summary>
        private static void RemovePolylines(params Polyline[] polylines)
        {
            var db = AcadApp.DocumentManager.MdiActiveDocument.Database;
            using (var trans = db.TransactionManager.StartTransaction())
            {
                foreach (var polyline in polylines)
                {
                    trans.GetObject(polyline.ObjectId, OpenMode.ForWrite);
                    polyline.Erase();
                }
                trans.Commit();
            }
            db.TransactionManager.QueueForGraphicsFlush();
        }
    }
    static class BeamSelector
    {
        /// <summary>
        /// Returns null when the selection is cancelled, when nothing is left after checking, or
        /// when Show form is chosen; showForm is only true in the last case.
        /// </summary>
        public static List<Polyline> SelectRawBeams(bool enableShowForm, out bool showForm)
        {
            try
            {
                showForm = false;
                var doc = AcadApp.DocumentManager.MdiActiveDocument;
                var ed = AcadApp.DocumentManager.MdiActiveDocument.Editor;
                // Entities are only read here, and the returned polylines are new objects outside
                // the database.
                using (OpenCloseTransaction trans = doc.Database.TransactionManager.StartOpenCloseTransaction())
                {
                    // Only lines and lightweight polylines not on the BRAVOTRAWall layer can be
                    // selected.
                    var scrollFilter = new SelectionFilter(new TypedValue[]
                    {
                      new TypedValue((int)DxfCode.Operator, "<and"),
                      new TypedValue((int)DxfCode.Start, "LINE,LWPOLYLINE"),
                      new TypedValue((int)DxfCode.Operator, "<not"),
                      new TypedValue((int)DxfCode.LayerName, "BRAVOTRAWall"),
                      new TypedValue((int)DxfCode.Operator, "not>"),
                      new TypedValue((int)DxfCode.Operator, "and>"),
                    });
                    PromptSelectionOptions prso = new PromptSelectionOptions();
                    // Duplicates are off, so one entity cannot turn into two beams; objects on
                    // locked layers remain selectable.
                    prso.AllowDuplicates = false;
                    prso.RejectObjectsOnLockedLayers = false;

                    if (enableShowForm)
                    {
                        prso.Keywords.Add("Show form");
                        prso.Keywords[0].Enabled = true;
                        var displayString = prso.Keywords.GetDisplayString(true);
                        prso.MessageForAdding = "\nSelect beam objects as line/polyline:" + displayString;
                        prso.MessageForRemoval = "\nRemove beam objects from list:" + displayString;
                        // GetSelection reports no keyword status, so the handler throws and the
                        // catch below turns that exception into the form request.
                        prso.KeywordInput += delegate (Object sender, SelectionTextInputEventArgs e)
                        {
                            throw new InvalidTimeZoneException("show form exception");
                        };
                    }
                    else
                    {
                        prso.MessageForAdding = "\nSelect beam objects as line/polyline:";
                        prso.MessageForRemoval = "\nRemove beam objects from list:";
                    }

                    var res = ed.GetSelection(prso, scrollFilter);
                    // Any status other than OK, including cancel, prints the message and returns
                    // null.
                    if (res.Status != PromptStatus.OK)
                    {
                        ed.WriteMessage("\nCant create beam from selected Line/Polyline!");
                        return null;
                    }

                    List<Polyline> connections = new List<Polyline>();
                    foreach (ObjectId id in res.Value.GetObjectIds())
                    {
                        Entity entity = trans.GetObject(id, OpenMode.ForRead) as Entity;
                        Point2d start = new Point2d();
                        Point2d end = new Point2d();

                        if (entity is Polyline polyline)
                        {
                            // Only two-vertex polylines can become beams; others are skipped with
                            // a message while the rest of the selection is still processed.
                            if (polyline.NumberOfVertices != 2)
                            {
                                ed.WriteMessage("\nBeam polyline must have only two vertices!");
                                continue;
                            }
                            start = polyline.StartPoint.Convert2d();
                            end = polyline.EndPoint.Convert2d();
                        }
                        else if (entity is Line line)
                        {
                            start = line.StartPoint.Convert2d();
                            end = line.EndPoint.Convert2d();
                        }

                        // Each beam is a fresh polyline built from the endpoints, so the factory
                        // never modifies the selected entity.
                        Polyline connection = new Polyline();
                        connection.AddVertexAt(0, start, 0.0, 0.0, 0.0);
                        connection.AddVertexAt(1, end, 0.0, 0.0, 0.0);
                        connections.Add(connection);
                    }
                    trans.Commit();
                    // If every selected polyline was rejected, null is returned just as for a
                    // cancel.
                    if (connections.Count == 0)
                        return null;
                    return connections;
                }
            }
            catch (InvalidTimeZoneException)
            {
                // Reached only through the keyword handler above.
                showForm = true;
                return null;
            }
        }
    }
}

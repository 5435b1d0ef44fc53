/*
 * Drives the interactive placement of a sprinkler point in a point jig. The user can tie the point
 * to up to two picked guide lines and lock its distance from each. Cursor samples go to JigSampler
 * and keywords to JigKeyword, while JigOK and JigCancel reset the state or step it back. The
 * results are exposed as MovingPoint, the two preview dimensions and PromoptPointOpts, which is
 * rebuilt after every sample and keyword. Progress is kept in paired show and fix flags: F picks
 * guide line A and then B, E enters the distance to A and then to B. Free steps measure from the
 * cursor, one fixed distance slides the point along a parallel to line A, and two fixed distances
 * put it where both offset parallels cross.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using System;
using NSVLibUtils;
using PelnoFen;
using AutomaticBeamRule.Models;
using AutomaticBeamRule;



namespace JigWithDimension
{
    public class JigOptionCreator
    {
        /// <summary>
        /// Point the sprinkler goes to: the raw cursor while no dimension exists, otherwise the
        /// point constrained by ShowFreeDim or ShowFixDim.
        /// </summary>
        public Point3d MovingPoint { get; set; }
        /// <summary>
        /// First guide line, set by the first F pick; for a polyline pick it is a new Line spanning
        /// the picked segment, and a failed pick leaves it null.
        /// </summary>
        private Line _guideLineA { get; set; }
        /// <summary>
        /// Second guide line, set by the F pick made once the first guide line is shown.
        /// </summary>
        private Line _guideLineB = null;

        /// <summary>
        /// True once a guide line is picked and its dimension is previewed; together with the fix
        /// flags these encode the current step.
        /// </summary>
        private bool _showDim1 = false;
        private bool _showDim2 = false;

        /// <summary>
        /// True once a distance to the matching guide line is entered with E, after which the point
        /// keeps that distance from the line.
        /// </summary>
        private bool _fixDimension1 = false;
        private bool _fixDimension2 = false;

        /// <summary>
        /// Previews rebuilt on every sample; DimLineA being null marks the initial step, which
        /// selects the full keyword set and the cancel-whole-jig path.
        /// </summary>
        public AlignedDimension DimLineA = null;
        public AlignedDimension DimLineB = null;

        /// <summary>
        /// Entered distances in drawing units, 0 when the distance prompt is not answered with OK.
        /// </summary>
        private double _distance1 = 0;
        private double _distance2 = 0;

        private Document _doc;
        /// <summary>
        /// Set by JigCancel when there is no dimension step left to undo.
        /// </summary>
        public bool Cancel = false;



        private Editor _ed;
        private Database _db;
        /// <summary>
        /// Used both to parse typed distances and to write dimension text.
        /// </summary>
        private DistanceUnitFormat _unit;
        /// <summary>
        /// Rebuilt from the step state after every keyword and every sample.
        /// </summary>
        public JigPromptPointOptions PromoptPointOpts { get; private set; } = new JigPromptPointOptions();



        public JigOptionCreator()
        {
            // Built before _doc is assigned, which works because it only reads DimLineA and the
            // flags, all still unset here.
            PromoptPointOpts = FindKeyWordAndMessage();
            _doc = Application.DocumentManager.MdiActiveDocument;
            _ed = _doc.Editor;
            _db = _doc.Database;
            // Millimetres use plain decimals; any other unit falls to the architectural format.
            if (InputData.Unit == Enums.Unit.Milimeter)
            {
                _unit = DistanceUnitFormat.Decimal;
            }
            else
            {
                _unit = DistanceUnitFormat.Architectural;
            }
        }



        /// <summary>
        /// Steps back one stage: unfixes the latest fixed distance, or hides the latest free
        /// dimension, or flags the whole jig as cancelled when no dimension exists. The next
        /// JigSampler call redraws from the remaining flags; for example, clearing _showDim2
        /// returns sampling to the fixed-A branch.
        /// </summary>
        public void JigCancel()
        {
            if (DimLineA == null)
            {
                Cancel = true;
            }
            else
            {
                // A null DimLineB means only the first guide line is in play, so only the first
                // flag pair is touched.
                if (DimLineB == null)
                {
                    if (_showDim1)
                    {
                        // if fixdimension1 == false 
                        if (_fixDimension1 == false)
                        {
                            _showDim1 = false;
                            DimLineA = null;
                        }
                        // if fixdimension1 == true
                        else
                        {
                            _fixDimension1 = false;
                        }
                    }
                }
                else
                {
                    if (_showDim2)
                    {
                        // if fixdimension2 == false
                        if (_fixDimension2 == false)
                        {
                            _showDim2 = false;
                            DimLineB = null;
                        }
                        // if fixdimension2 == true
                        else
                        {
                            _fixDimension2 = false;
                        }
                    }
                }

            }
        }



        /// <summary>
        /// Clears every flag and preview so the next placement starts at the initial keyword set;
        /// guide lines and distances stay stored but are unused until the flags are set again.
        /// </summary>
        public void JigOK()
        {
            _showDim1 = false;
            _showDim2 = false;

            _fixDimension1 = false;
            _fixDimension2 = false;

            DimLineA = null;
            DimLineB = null;
        }



        /// <summary>
        /// Acts only on F and E; any other keyword just falls through to the rebuild of the prompt
        /// options.
        /// </summary>
        public void JigKeyword(string keyword, Transaction tr, Sprinkler sprinkler)
        {
            switch (keyword)
            {
                // On each press F first adds outline lines around every beam in Obstructions to
                // the current space, then picks guide line A, or guide line B once A is shown.
                case "F":
                    BlockTableRecord btr = (BlockTableRecord)tr.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite);
                    foreach (Beam beam in Obstructions.GetInstance().Beams)
                    {
                        Polyline polyline = beam.CenterPolyline;
                        foreach (Line line in CreateOffset.AsLineAroundPolyline(polyline, polyline.ConstantWidth))
                        {
                            line.Layer = "BRAVOTRABeam";
                            line.ColorIndex = 253;
                            line.Transparency = new Autodesk.AutoCAD.Colors.Transparency(70);
                            btr.AppendEntity(line);
                            tr.AddNewlyCreatedDBObject(line, true);
                            // Queues a screen update so the added outlines can appear before the
                            // pick prompt below.
                            _doc.Database.TransactionManager.QueueForGraphicsFlush();
                        }
                    }
                    // A failed pick leaves the show flag unset, so the step does not advance.
                    if (!_showDim1)
                    {
                        bool result = SelectEntity(true, tr);
                        if (result)
                        {
                            _showDim1 = true;
                        }
                    }
                    else
                    {
                        bool result = SelectEntity(false, tr);
                        if (result)
                        {
                            _showDim2 = true;
                        }
                    }
                    break;
                case "E":
                    // The first E fixes distance A, the next one distance B.
                    if (!_fixDimension1)
                    {
                        _distance1 = GetDistance();
                        _fixDimension1 = true;
                    }
                    else
                    {
                        _distance2 = GetDistance();
                        _fixDimension2 = true;
                        // Parallel guide lines give offset parallels with no single crossing for
                        // ShowFixDim, so the second fix is withdrawn and sampling stays in the
                        // free-B step.
                        if (Check.IsParallel(_guideLineA, _guideLineB))
                        {
                            _fixDimension2 = false;
                        }
                    }
                    break;
            }
            // Rebuilt so the prompt reflects the new step at once.
            PromoptPointOpts = FindKeyWordAndMessage();
        }



        /// <summary>
        /// Reads the distance as text and parses it with Converter in the chosen unit format;
        /// returns 0.0 when the prompt does not end with OK.
        /// </summary>
        private double GetDistance()
        {
            double distance = 0.0;//初始化距離
            // Queues a redraw so the current preview stays on screen while the user types.
            _db.TransactionManager.QueueForGraphicsFlush();

            PromptStringOptions opt = new PromptStringOptions("");

            // Any unit value other than these two leaves the message empty.
            switch (InputData.Unit)
            {
                case Enums.Unit.Milimeter:
                    opt.Message = "\nInsert distance (mm)";
                    break;
                case Enums.Unit.Inch:
                    opt.Message = "\nInsert distance (ft inch)";
                    break;
            }

            PromptResult res = _ed.GetString(opt);
            if (res.Status == PromptStatus.OK)
            {
                distance = Converter.StringToDistance(res.StringResult, _unit);
            }
            return distance;
        }



        /// <summary>
        /// Prompts for a line or lightweight polyline, reduces the pick to one Line and stores it
        /// as guide line A or B, returning whether a line was obtained. The chosen guide line is
        /// overwritten even on failure, then with null.
        /// </summary>
        private bool SelectEntity(bool isfirstDim, Transaction tr)
        {
            PromptEntityOptions peo = new PromptEntityOptions("\nSelect line: ");
            peo.SetRejectMessage("\nMust be a line or polyline");
            // Exact class matching, so only Line and Polyline themselves pass; other picks get the
            // reject message.
            peo.AddAllowedClass(typeof(Line), true);
            peo.AddAllowedClass(typeof(Polyline), true);

            PromptEntityResult res = _ed.GetEntity(peo);
            Line linePart = null;
            bool result = false;
            if (res.Status == PromptStatus.OK)
            {
                // A polyline pick is reduced to the straight segment between the two vertices
                // around the picked point.
                if (res.ObjectId.ObjectClass.DxfName == "LINE")
                {
                    linePart = tr.GetObject(res.ObjectId, OpenMode.ForRead) as Line;
                    result = true;
                }
                else if (res.ObjectId.ObjectClass.DxfName == "LWPOLYLINE")
                {
                    Polyline pl = tr.GetObject(res.ObjectId, OpenMode.ForRead) as Polyline;
                    // Projects the pick onto the polyline; the integer part of its parameter is
                    // the start vertex of the picked segment.
                    Point3d p = pl.GetClosestPointTo(res.PickedPoint, false);
                    double parameter = pl.GetParameterAtPoint(p);
                    // A pick exactly on a vertex takes the segment starting there, or the last
                    // segment when that vertex is the end of the polyline.
                    double startIndex = Math.Floor(parameter);
                    // Example: an open 4-vertex polyline picked at its end has parameter 3.0, so
                    // the start 3 steps back to 2 and the segment is 2 to 3, while a pick at 1.4
                    // keeps start 1.
                    if (startIndex > pl.NumberOfVertices - 1 || (!pl.Closed && startIndex >= pl.NumberOfVertices - 1))
                    {
                        startIndex = startIndex - 1;
                    }
                    // Example: on a closed 4-vertex polyline, parameter 3.5 gives start 3 and end
                    // 4, which wraps below to 0.
                    double index = startIndex + 1;
                    // An end index beyond the last vertex means the closing segment of a closed
                    // polyline, so it wraps back to vertex 0.
                    if (index > pl.NumberOfVertices - 1)
                    {
                        index = 0;
                    }
                    // A new Line held only in memory, not added to any space.
                    linePart = new Line(pl.GetPoint3dAt((int)startIndex), pl.GetPoint3dAt((int)index));

                    result = true;
                }
            }
            if (isfirstDim)
            {
                _guideLineA = linePart;
            }
            else
            {
                _guideLineB = linePart;
            }
            return result;
        }



        /// <summary>
        /// Refreshes the prompt options, then recomputes MovingPoint and both previews for the
        /// current step. The options come from DimLineA and the flags as left by the previous
        /// sample, because they are rebuilt before the dimensions.
        /// </summary>
        public void JigSampler(Point3d jigPoint)
        {
            PromoptPointOpts = FindKeyWordAndMessage(); 

            if (DimLineA == null)
            {
                // Until a dimension exists the point follows the cursor unchanged; in later steps
                // the Show methods overwrite it.
                MovingPoint = jigPoint;
            }

            // Steps in order: free A, fixed A with no second line, free B with A fixed, both
            // fixed.
            if (_showDim1 && !_fixDimension1)
            {
                (DimLineA, DimLineB, MovingPoint) = ShowFreeDim(jigPoint);
            }

            else if (_fixDimension1 && !_showDim2)
            {
                (DimLineA, DimLineB, MovingPoint) = ShowFixDim(jigPoint);
            }

            else if (_showDim2 && !_fixDimension2)
            {
                (DimLineA, DimLineB, MovingPoint) = ShowFreeDim(jigPoint);
            }

            else if (_showDim2 && _fixDimension2)
            {
                (DimLineA, DimLineB, MovingPoint) = ShowFixDim(jigPoint);
            }

        }



        /// <summary>
        /// Offers the full keyword list before any dimension exists. While a free dimension waits
        /// for a distance, only E is offered. After the first distance is fixed the full list
        /// returns, so F can pick the next line.
        /// </summary>
        private JigPromptPointOptions FindKeyWordAndMessage()
        {
            JigPromptPointOptions opt = new JigPromptPointOptions();
            if (DimLineA == null)
            {
                opt.Message = "\nInsert Sprinkler or ";
                opt.Keywords.Add("S", "S", "Show Form", true, true);
                opt.Keywords.Add("W", "W", "create Wall", true, true);
                opt.Keywords.Add("L", "L", "create beam as Line", true, true);
                opt.Keywords.Add("F", "F", "Fix position", true, true);
                opt.Keywords.Add("B", "B", "select Beam", true, true);
                opt.Keywords.Add("C", "C", "select Column", true, true);
                opt.Keywords.Add("RB", "RB", "Rectangular Beam", true, true);
                opt.Keywords.Add("RC", "RC", "Rectangular Column", true, true);
                opt.Keywords.Add("O", "O", "create Object", true, true);
            }
            else
            {

                // This test matches whenever _showDim2 is set, so every step with a second guide
                // line offers only E.
                if ((_showDim1 && !_fixDimension1) || _showDim2)
                {
                    opt.Keywords.Clear();
                    opt.Keywords.Add("E", "E", "Enter Distance", true, true);
                    opt.Message = "\nInsert Sprinkler:";
                }
                else if ((_showDim2 && _fixDimension2) || (_fixDimension1 && !_showDim2))
                {
                    opt.Message = "\nInsert Sprinkler or ";
                    opt.Keywords.Add("S", "S", "Show from", true, true);
                    opt.Keywords.Add("W", "W", "create Wall", true, true);
                    opt.Keywords.Add("L", "L", "create beam as Line", true, true);
                    opt.Keywords.Add("F", "F", "Fix postion", true, true);
                    opt.Keywords.Add("B", "B", "select Beam", true, true);
                    opt.Keywords.Add("C", "C", "select Column", true, true);
                    opt.Keywords.Add("RB", "RB", "Rectangular Beam", true, true);
                    opt.Keywords.Add("RC", "RC", "Rectangular Column", true, true);
                    opt.Keywords.Add("O", "O", "create Object", true, true);
                }
            }
            // Makes the keyword names appear after the message text.
            opt.AppendKeywordsToMessage = true;
            return opt;
        }


        /// <summary>
        /// Builds the previews while the latest distance is still free. For free A the point is the
        /// cursor and DimLineA runs from it to line A. For free B the point is first pulled to
        /// distance1 from line A, and DimLineB runs from there to line B.
        /// </summary>
        private (AlignedDimension, AlignedDimension, Point3d) ShowFreeDim(Point3d jigPoint)
        {
            AlignedDimension dimLineA = null;
            AlignedDimension dimLineB = null;
            Point3d pointOfLineA = new Point3d();
            Point3d jigPointDeepCopy = jigPoint;

            if (_showDim1 && !_fixDimension1)
            {
                // Passing true extends the guide line, so the foot can fall beyond the picked
                // segment.
                pointOfLineA = _guideLineA.GetClosestPointTo(jigPointDeepCopy, true);
                dimLineA = new AlignedDimension
                {
                    XLine1Point = jigPointDeepCopy,
                    XLine2Point = pointOfLineA,
                    DimLinePoint = new Point3d((jigPointDeepCopy.X + pointOfLineA.X) / 2, (jigPointDeepCopy.Y + pointOfLineA.Y) / 2, 0)
                };
                // Converter writes the text from the measured length in the chosen unit format,
                // replacing the dimension's own text.
                dimLineA.DimensionText = Converter.DistanceToString(pointOfLineA.DistanceTo(jigPointDeepCopy), _unit, 0);

                dimLineA.DimensionStyle = _doc.Database.Dimstyle;
            }
            else if (_showDim2)
            {
                pointOfLineA = _guideLineA.GetClosestPointTo(jigPointDeepCopy, true);

                // Keeps the cursor's side of line A but sets the length to distance1: with line A
                // on the X axis, cursor (30,40) and distance1 100, the foot is (30,0) and the
                // point becomes (30,100).
                Vector3d DirVectorB = pointOfLineA.GetVectorTo(jigPointDeepCopy).GetNormal() * _distance1;
                jigPointDeepCopy = pointOfLineA.Add(DirVectorB);

                dimLineA = new AlignedDimension
                {
                    XLine1Point = jigPointDeepCopy,
                    XLine2Point = pointOfLineA,
                    DimLinePoint = new Point3d((jigPointDeepCopy.X + pointOfLineA.X) / 2, (jigPointDeepCopy.Y + pointOfLineA.Y) / 2, 0)
                };
                dimLineA.DimensionText = Converter.DistanceToString(pointOfLineA.DistanceTo(jigPointDeepCopy), _unit, 0);
                // Opens the dimension style table through the top transaction before the current
                // style is assigned, so a top transaction must be active while sampling.
                _doc.Database.TransactionManager.TopTransaction.GetObject(_doc.Database.DimStyleTableId, OpenMode.ForRead, false);
                dimLineA.DimensionStyle = _doc.Database.Dimstyle;

                if (_guideLineB != null)
                {
                    pointOfLineA = _guideLineB.GetClosestPointTo(jigPointDeepCopy, true);
                    dimLineB = new AlignedDimension
                    {
                        XLine1Point = jigPointDeepCopy,
                        XLine2Point = pointOfLineA,
                        DimLinePoint = new Point3d((jigPointDeepCopy.X + pointOfLineA.X) / 2, (jigPointDeepCopy.Y + pointOfLineA.Y) / 2, 0)
                    };
                    dimLineB.DimensionText = Converter.DistanceToString(pointOfLineA.DistanceTo(jigPointDeepCopy), _unit, 0);
                    _doc.Database.TransactionManager.TopTransaction.GetObject(_doc.Database.DimStyleTableId, OpenMode.ForRead, false);
                    dimLineB.DimensionStyle = _doc.Database.Dimstyle;
                }
            }
            return (dimLineA, dimLineB, jigPointDeepCopy);
        }



        /// <summary>
        /// Builds the previews when distances are fixed. With only A fixed, the point slides along
        /// a parallel to line A at distance1. With both fixed, it sits at the crossing of the
        /// parallels to A and B at distance1 and distance2.
        /// </summary>
        private (AlignedDimension, AlignedDimension, Point3d) ShowFixDim(Point3d jigPoint)
        {
            AlignedDimension dimLineA = null;
            AlignedDimension dimLineB = null;
            Point3d pointOfLineA = new Point3d();
            Point3d jigPointDeepCopy = jigPoint;

            _doc.Database.TransactionManager.TopTransaction.GetObject(_doc.Database.DimStyleTableId, OpenMode.ForRead, false);

            if (_fixDimension1 && !_fixDimension2)
            {
                pointOfLineA = _guideLineA.GetClosestPointTo(jigPointDeepCopy, true);

                Vector3d DirVectorB = pointOfLineA.GetVectorTo(jigPointDeepCopy).GetNormal() * _distance1;
                jigPointDeepCopy = pointOfLineA.Add(DirVectorB);

                dimLineA = new AlignedDimension
                {
                    XLine1Point = jigPointDeepCopy,
                    XLine2Point = pointOfLineA,
                    DimLinePoint = new Point3d((jigPointDeepCopy.X + pointOfLineA.X) / 2, (jigPointDeepCopy.Y + pointOfLineA.Y) / 2, 0)
                };

                dimLineA.DimensionText = Converter.DistanceToString(pointOfLineA.DistanceTo(jigPointDeepCopy), _unit, 0);

                dimLineA.DimensionStyle = _doc.Database.Dimstyle;
            }
            else if (_showDim2 && _fixDimension2)
            {
                if (_guideLineB != null)
                {
                    Point3d pointOfLineB = new Point3d();

                    pointOfLineA = _guideLineA.GetClosestPointTo(jigPointDeepCopy, true);

                    Vector3d DirVectorB = pointOfLineA.GetVectorTo(jigPointDeepCopy).GetNormal() * _distance1;
                    Point3d newPointA = pointOfLineA.Add(DirVectorB);
                    // Infinite construction lines through each offset point, parallel to their
                    // guide lines, kept only in memory for the intersection.
                    Xline xLineA = new Xline
                    {
                        BasePoint = newPointA
                    };
                    xLineA.UnitDir = _guideLineA.StartPoint.GetVectorTo(_guideLineA.EndPoint).GetNormal();

                    pointOfLineB = _guideLineB.GetClosestPointTo(jigPointDeepCopy, true);
                    DirVectorB = pointOfLineB.GetVectorTo(jigPointDeepCopy).GetNormal() * _distance2;
                    Point3d newPointB = pointOfLineB.Add(DirVectorB);
                    Xline xLineB = new Xline();
                    xLineB.BasePoint = newPointB;
                    xLineB.UnitDir = _guideLineB.StartPoint.GetVectorTo(_guideLineB.EndPoint).GetNormal();

                    // Example: line A on the X axis, line B on the Y axis, distances 100 and 50,
                    // cursor (30,40). The offsets are (30,100) and (50,40), giving parallels y=100
                    // and x=50 that cross at (50,100).
                    Point3dCollection newPointsOfCrossing = new Point3dCollection();
                    xLineA.IntersectWith(xLineB,
                                        Intersect.OnBothOperands,
                                        newPointsOfCrossing,
                                        IntPtr.Zero,
                                        IntPtr.Zero);

                    // With no crossing, the cursor point and the feet computed from it are kept.
                    if (newPointsOfCrossing.Count > 0)
                    {
                        jigPointDeepCopy = newPointsOfCrossing[0];
                        // Feet are recomputed from the crossing; in the example they are (50,0)
                        // and (0,100), so the dimensions read 100 and 50.
                        pointOfLineA = _guideLineA.GetClosestPointTo(jigPointDeepCopy, true);
                        pointOfLineB = _guideLineB.GetClosestPointTo(jigPointDeepCopy, true);
                    }


                    dimLineA = new AlignedDimension
                    {
                        XLine1Point = jigPointDeepCopy,
                        XLine2Point = pointOfLineA,
                        DimLinePoint = new Point3d((jigPointDeepCopy.X + pointOfLineA.X) / 2, (jigPointDeepCopy.Y + pointOfLineA.Y) / 2, 0)
                    };
                    dimLineA.DimensionText = Converter.DistanceToString(pointOfLineA.DistanceTo(jigPointDeepCopy), _unit, 0);

                    dimLineB = new AlignedDimension
                    {
                        XLine1Point = jigPointDeepCopy,
                        XLine2Point = pointOfLineB,
                        DimLinePoint = new Point3d((jigPointDeepCopy.X + pointOfLineB.X) / 2, (jigPointDeepCopy.Y + pointOfLineB.Y) / 2, 0)
                    };
                    dimLineB.DimensionText = Converter.DistanceToString(pointOfLineB.DistanceTo(jigPointDeepCopy), _unit, 0);
                    dimLineA.DimensionStyle = _doc.Database.Dimstyle;
                    dimLineB.DimensionStyle = _doc.Database.Dimstyle;
                }
            }
            return (dimLineA, dimLineB, jigPointDeepCopy);
        }
    }
}

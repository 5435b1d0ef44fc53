/*
 * Guides a sprinkler's position during a point jig by measuring it against one or two picked guide
 * lines. JigKeyword advances four stage flags: F picks the first guide line, E fixes its distance,
 * a second F picks another guide line and a second E fixes that distance. On each sample,
 * JigSampler builds live AlignedDimension objects from the cursor to the guide lines. Once
 * distances are fixed, it snaps MovingPoint to those offsets. JigCancel steps back one stage, and
 * JigOK clears them all. The keyword prompt is rebuilt after every keyword and sample so the
 * offered choices follow the stage.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using PotentialCoverageArea;
using System;
using System.Text.RegularExpressions;
using Design_Assistant.Sprinkler;
using PelnoFen.Enums;

namespace Design_Assistant
{

    public class JigOptionCreator
    {
        /// <summary>
        /// Second guide line, set by the second F pick. A cancelled pick sets it to null.
        /// </summary>
        private Line _guideLineB;
        /// <summary>
        /// Stage flags. _showDim1 and _showDim2 mean a guide line was picked for the first or
        /// second dimension, and _fixDimension1 and _fixDimension2 mean its distance was entered.
        /// JigSampler, JigCancel and FindKeyWordAndMessage all branch on these four values.
        /// </summary>
        private bool _showDim1 = false;
        private bool _showDim2 = false;
        private bool _fixDimension1 = false;
        private bool _fixDimension2 = false;

        /// <summary>
        /// Snapped sprinkler position. It follows the raw cursor only while DimLineA is null;
        /// otherwise it is taken from the point returned by ShowFreeDim or ShowFixDim.
        /// </summary>
        public Point3d MovingPoint { get; set; }
        private Line _guideLineA { get; set; }
        public AlignedDimension DimLineA;
        public AlignedDimension DimLineB;

        /// <summary>
        /// Distances typed by the user. In FT mode they hold feet, because ConvertToInch returns
        /// feet, and are multiplied by 12 before being used as drawing offsets.
        /// </summary>
        private double _distance1;
        private double _distance2;

        private Autodesk.AutoCAD.ApplicationServices.Document _doc;

        public bool Cancel = false;
        private Editor _ed;
        private Database _db;

        /// <summary>
        /// Rebuilt by FindKeyWordAndMessage in the constructor, after every keyword and on every
        /// sample.
        /// </summary>
        public JigPromptPointOptions PromoptPointOpts { get; private set; } = new JigPromptPointOptions();


        private WallsAndSoffits _wallsAndSoffits;
        /// <summary>
        /// While this is false in a small room, the rotation prompt set is offered instead of the
        /// simple or sidewall one.
        /// </summary>
        private readonly bool _hasRotatedBefore;

        public JigOptionCreator(WallsAndSoffits wallsAndSoffits, bool hasRotatedBefore = false)
        {
            _wallsAndSoffits = wallsAndSoffits;
            _hasRotatedBefore = hasRotatedBefore;

            // FindKeyWordAndMessage reads _wallsAndSoffits and _hasRotatedBefore, so both must be
            // assigned before this call.
            PromoptPointOpts = this.FindKeyWordAndMessage();
            _doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            _ed = _doc.Editor;
            _db = _doc.Database;
        }

        /// <summary>
        /// Undoes one step per call. With no first dimension it sets Cancel. In the first-dimension
        /// stage it unfixes an entered distance, or removes the dimension if no distance was
        /// entered yet. When DimLineB exists, the same steps apply to the second dimension. If
        /// DimLineA exists but _showDim1 is false, nothing changes.
        /// </summary>
        public void JigCancel()
        {
            if (DimLineA == null)
            {
                Cancel = true;
                return;
            }

            if (DimLineB == null)
            {
                if (_showDim1)
                {
                    if (!_fixDimension1)
                    {
                        _showDim1 = false;
                        DimLineA = null;
                        return;
                    }

                    _fixDimension1 = false;
                }
            }
            else
            {
                if (_showDim2)
                {
                    if (!_fixDimension2)
                    {
                        _showDim2 = false;
                        DimLineB = null;
                        return;
                    }

                    _fixDimension2 = false;
                }
            }
        }

        /// <summary>
        /// Clears every stage flag and both dimensions, so the next placement begins at the first
        /// stage; the guide lines and typed distances are left in place.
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
        /// F picks the first guide line, or the second once the first is shown. E fixes the first
        /// distance, or the second once the first is fixed. Other keywords leave the state
        /// unchanged, though the prompt is still rebuilt.
        /// </summary>
        public void JigKeyword(string keyword, AbstractSprinkler sprinkler, bool didRotate)
        {
            switch (keyword)
            {
                case "F":
                    if (!_showDim1)
                    {
                        if (SelectEntity(true))
                        {
                            _showDim1 = true;
                        }
                    }
                    else
                    {
                        if (SelectEntity(false))
                        {
                            _showDim2 = true;
                        }
                    }

                    break;

                case "E":
                    if (!_fixDimension1)
                    {
                        _distance1 = GetDistance(_wallsAndSoffits);
                        _fixDimension1 = true;
                    }
                    else
                    {
                        _distance2 = GetDistance(_wallsAndSoffits);
                        _fixDimension2 = true;

                        // Two offsets from parallel guide lines have no single crossing for
                        // ShowFixDim to snap to, so the second distance is left unfixed and stays
                        // free.
                        if (IsParallel(_guideLineA, _guideLineB))
                        {
                            _fixDimension2 = false;
                        }
                    }

                    break;
            }

            this.PromoptPointOpts = this.FindKeyWordAndMessage();
        }

        /// <summary>
        /// Compares the unit directions of the two lines; IsParallelTo also counts opposite
        /// directions as parallel.
        /// </summary>
        private bool IsParallel(Line line1, Line line2)
        {
            Vector3d n_1 = line1.Delta.GetNormal();
            Vector3d n_2 = line2.Delta.GetNormal();

            return n_1.IsParallelTo(n_2);
        }

        /// <summary>
        /// The prompt names the active unit. MM input must parse as a plain number, otherwise an
        /// exception is thrown. FT input goes through ConvertToInch, which yields feet. A prompt
        /// that does not return OK yields 0. A graphics flush is queued before prompting so the
        /// current preview is drawn while the user types.
        /// </summary>
        private double GetDistance(WallsAndSoffits wallsAndSoffits)
        {
            double result = 0;
            _db.TransactionManager.QueueForGraphicsFlush();
            PromptStringOptions pDist = new PromptStringOptions("");

            switch (InputData.Unit)
            {
                case Unit.MM:
                    {
                        pDist.Message = "\nInsert distance (mm)";
                        
                        break;
                    }
                case Unit.FT:
                    {
                        pDist.Message = "\nInsert distance (ft inch)";
                        
                        break;
                    }
            }

            PromptResult prResult = _ed.GetString(pDist);
            if (prResult.Status == PromptStatus.OK)
            {
                if (InputData.Unit == Unit.FT)
                {
                    result = ConvertToInch(prResult.StringResult);
                }
                else
                {
                    if (double.TryParse(prResult.StringResult, out result))
                    {
                        return result;
                    }
                    else
                    {
                        throw new Exception("Eneterd value is not currect!");
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Lets the user pick a Line or lightweight polyline and stores it as guide line A or B. A
        /// picked LINE is used as the database object itself, while for a polyline only the picked
        /// segment is copied into a new, unsaved Line. Returns false when the pick is cancelled,
        /// and the chosen guide line is then null.
        /// </summary>
        private bool SelectEntity(bool isfirstDim)
        {
            PromptEntityOptions peo = new PromptEntityOptions("\nSelect line: ");
            peo.SetRejectMessage("\nMust be a line or polyline");
            peo.AddAllowedClass(typeof(Line), true);
            peo.AddAllowedClass(typeof(Polyline), true);

            PromptEntityResult per = _ed.GetEntity(peo);
            Line lineToShoot = null;
            bool returnValue = false;

            if (per.Status == PromptStatus.OK)
            {
                using (OpenCloseTransaction tr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartOpenCloseTransaction())
                {
                    if (per.ObjectId.ObjectClass.DxfName == "LINE")
                    {
                        lineToShoot = tr.GetObject(per.ObjectId, OpenMode.ForRead) as Line;
                        returnValue = true;
                    }
                    else if (per.ObjectId.ObjectClass.DxfName == "LWPOLYLINE")
                    {
                        Polyline pl = tr.GetObject(per.ObjectId, OpenMode.ForRead) as Polyline;
                        // The pick point is projected onto the polyline because
                        // GetParameterAtPoint needs a point on the curve; the parameter's integer
                        // part is the segment's start vertex.
                        Point3d clickedPoint = pl.GetClosestPointTo(per.PickedPoint, false);
                        double parameterAtPoint = pl.GetParameterAtPoint(clickedPoint);

                        // A picked polyline segment runs from vertex floor(p) to the next one; for
                        // p = 2.4 that is vertices 2 and 3. A pick exactly on a vertex takes the
                        // segment starting there, or the last segment when that vertex is the end
                        // of the polyline; past the last vertex the segment wraps to vertex 0, the
                        // closing segment.
                        int startParameter = (int)Math.Floor(parameterAtPoint);
                        // For an open polyline with 4 vertices, a pick at its end gives p = 3,
                        // which is lowered to 2, so the segment runs from vertex 2 to vertex 3.
                        if (startParameter > pl.NumberOfVertices - 1 || (!pl.Closed && startParameter >= pl.NumberOfVertices - 1))
                        {
                            startParameter--;
                        }
                        int endParameter = startParameter + 1;
                        // For a closed polyline with 4 vertices, start 3 gives end 4, which wraps
                        // to 0.
                        if (endParameter > pl.NumberOfVertices - 1)
                        {
                            endParameter = 0;
                        }

                        lineToShoot = new Line(pl.GetPoint3dAt(startParameter), pl.GetPoint3dAt(endParameter));
                        returnValue = true;
                    }

                    tr.Commit();
                }
            }

            if (isfirstDim)
            {
                _guideLineA = lineToShoot;
            }
            else
            {
                _guideLineB = lineToShoot;
            }

            return returnValue;
        }

        /// <summary>
        /// Runs for each cursor sample and picks one of four modes from the flags: first dimension
        /// free, first distance fixed, second guide line with its distance open, and both distances
        /// fixed. When no mode applies, the dimensions keep their previous values.
        /// </summary>
        public void JigSampler(Point3d jigPoint)
        {
            PromoptPointOpts = FindKeyWordAndMessage();

            if (DimLineA == null)
            {
                MovingPoint = jigPoint;
            }

            (AlignedDimension newDimline, AlignedDimension newDimline2, Point3d updatedMovingPoint) = (null, null, new Point3d());

            if (_showDim1 && !_fixDimension1)
            {
                (newDimline, newDimline2, updatedMovingPoint) = ShowFreeDim(jigPoint); // from jigPoint
                DimLineA = newDimline;
                DimLineB = newDimline2;
                MovingPoint = updatedMovingPoint;
            }
            else if (_fixDimension1 && !_showDim2)
            {
                (newDimline, newDimline2, updatedMovingPoint) = ShowFixDim(jigPoint); // for update heavy sprinklers
                DimLineA = newDimline;
                DimLineB = newDimline2;
                MovingPoint = updatedMovingPoint;
            }
            else if (_showDim2 && !_fixDimension2)
            {
                (newDimline, newDimline2, updatedMovingPoint) = ShowFreeDim(jigPoint); // for 2 dims
                // In this mode, ShowFreeDim holds the point at the fixed first distance from guide
                // line A and measures the distance to guide line B freely.
                DimLineA = newDimline;
                DimLineB = newDimline2;
                MovingPoint = updatedMovingPoint;
            }
            else if (_showDim2 && _fixDimension2)
            {
                (newDimline, newDimline2, updatedMovingPoint) = ShowFixDim(jigPoint); // for fix 2 dims;
                DimLineA = newDimline;
                DimLineB = newDimline2;
                MovingPoint = updatedMovingPoint;
            }
        }

        /// <summary>
        /// Chooses the prompt set by precedence: small room not yet rotated, then sidewall,
        /// otherwise the simple set. No first dimension gives NoDim1. A first guide line with an
        /// open distance, or any second guide line, gives Fixing. A fixed first distance with no
        /// second guide line gives NoDim2. If none matches, the message and keywords stay empty.
        /// </summary>
        private JigPromptPointOptions FindKeyWordAndMessage()
        {
            MessageKeyword messageKeyword = new MessageKeyword("", "");
            IPromptSprinkler iPromptSprinkler = new SimpleKeywordPrompt();
            if(InputData.SprinklerOrientation == SprinklerOrientation.Sidewall)
            {
                iPromptSprinkler = new SidewallKeywordPrompt();
            }

            if(_wallsAndSoffits.IsSmallRoom && !_hasRotatedBefore)
            {
                iPromptSprinkler = new RotationKeywordPrompt();
            }

            if (DimLineA == null)
            {
                messageKeyword = iPromptSprinkler.NoDim1();
            }
            else if ((_showDim1 && !_fixDimension1) || _showDim2)
            {
                messageKeyword = iPromptSprinkler.Fixing();
            }
            else if ((_showDim2 && _fixDimension2) || (_fixDimension1 && !_showDim2))
            {
                messageKeyword = iPromptSprinkler.NoDim2();
            }

            JigPromptPointOptions newPromoptPointOpts = new JigPromptPointOptions();
            newPromoptPointOpts.SetMessageAndKeywords(messageKeyword.MessageString, messageKeyword.KeywordString);
            return newPromoptPointOpts;
        }

        /// <summary>
        /// The result is in feet, since the callers multiply it by 12. A plain number is taken as
        /// is, X' gives X, and X'-Y" gives X + Y/12; for example, 10'-6" gives 10 + 6/12 = 10.5.
        /// Blank input throws ArgumentException, and unmatched text throws FormatException.
        /// </summary>
        public static double ConvertToInch(string heightString)
        {
            if (string.IsNullOrWhiteSpace(heightString))
            {
                throw new ArgumentException("Height string cannot be null or empty");
            }

            heightString = heightString.Trim();

            double parsedDouble;
            if (double.TryParse(heightString, out parsedDouble))
            {
                return parsedDouble;
            }

            Regex feetRegex = new Regex(@"^(\d+)'$");
            var match = feetRegex.Match(heightString);
            if (match.Success && int.TryParse(match.Groups[1].Value, out int totalFeet))
            {
                return totalFeet;
            }

            // The apostrophe, dash and inch mark are all optional and the pattern is not anchored,
            // so "10 6" also matches and gives 10.5.
            Regex combinedRegex = new Regex(@"(\d+)'?\s*-?\s*(\d+)\""?");
            var combinedMatch = combinedRegex.Match(heightString);
            if (combinedMatch.Success && combinedMatch.Groups.Count >= 3 &&
                int.TryParse(combinedMatch.Groups[1].Value, out int feet) &&
                int.TryParse(combinedMatch.Groups[2].Value, out int inches))
            {
                return feet + (inches / 12.0);
            }

            throw new FormatException($"Invalid height format: {heightString}. Expected formats: X' Y\", X', or X.Y");
        }

        /// <summary>
        /// In the first stage, it measures from the cursor to its closest point on guide line A's
        /// infinite extension. When a second guide line is shown, the point is moved along the
        /// perpendicular from line A to exactly the first fixed distance, keeping the cursor's
        /// side. A second dimension then measures freely to line B if that line exists.
        /// </summary>
        private (AlignedDimension, AlignedDimension, Point3d) ShowFreeDim(Point3d jigPoint)
        {
            AlignedDimension newDimLine = null; // editing
            AlignedDimension newDimLine2 = null; // editing
            Point3d guideLinePoint;
            Point3d movingPoint = jigPoint;
            double snapToAnotherDim1 = 1;

            switch (InputData.Unit)
            {
                case Unit.MM:
                    snapToAnotherDim1 = _distance1;
                    break;

                case Unit.FT:
                    // FT distances are feet, so multiplying by 12 gives drawing offsets in inches;
                    // for example, 10.5 feet becomes 126.
                    snapToAnotherDim1 = _distance1 * 12;
                    break;
            }

            if (_showDim1 && !_fixDimension1)
            {
                guideLinePoint = _guideLineA.GetClosestPointTo(movingPoint, true);

                newDimLine = new AlignedDimension()
                {
                    XLine1Point = movingPoint,
                    XLine2Point = guideLinePoint,
                    DimLinePoint = new Point3d((movingPoint.X + guideLinePoint.X) / 2, (movingPoint.Y + guideLinePoint.Y) / 2, 0),
                };
                // The distance is formatted to one decimal, then rewritten as feet and inches in
                // FT mode; in MM mode the number is shown unchanged.
                newDimLine.DimensionText = ConvertInchToFtInch(guideLinePoint.DistanceTo(movingPoint).ToString("######0.0"));
                newDimLine.DimensionStyle = _doc.Database.Dimstyle;
            }
            else if (_showDim2)
            {
                guideLinePoint = _guideLineA.GetClosestPointTo(movingPoint, true);
                Vector3d vectorTemp = guideLinePoint.GetVectorTo(movingPoint).GetNormal() * snapToAnotherDim1;
                movingPoint = guideLinePoint.Add(vectorTemp);

                newDimLine = new AlignedDimension()
                {
                    XLine1Point = movingPoint,
                    XLine2Point = guideLinePoint,
                    DimLinePoint = new Point3d((movingPoint.X + guideLinePoint.X) / 2, (movingPoint.Y + guideLinePoint.Y) / 2, 0),
                };
                newDimLine.DimensionStyle = _doc.Database.Dimstyle;
                if (_guideLineB != null)
                {
                    guideLinePoint = _guideLineB.GetClosestPointTo(movingPoint, true);
                    newDimLine2 = new AlignedDimension()
                    {
                        XLine1Point = movingPoint,
                        XLine2Point = guideLinePoint,
                        DimLinePoint = new Point3d((movingPoint.X + guideLinePoint.X) / 2, (movingPoint.Y + guideLinePoint.Y) / 2, 0),
                    };
                    newDimLine2.DimensionText = ConvertInchToFtInch(guideLinePoint.DistanceTo(movingPoint).ToString("######0.0"));
                    newDimLine2.DimensionStyle = _doc.Database.Dimstyle;
                }
            }

            return (newDimLine, newDimLine2, movingPoint);
        }

        /// <summary>
        /// With only the first distance fixed, the point is snapped to that offset from guide line
        /// A. With both fixed, each guide line is offset toward the cursor by its own distance as
        /// an infinite Xline, and the crossing of the two Xlines becomes the point. If they do not
        /// cross, the point stays at the cursor, and both dimensions are measured from there.
        /// </summary>
        private (AlignedDimension, AlignedDimension, Point3d) ShowFixDim(Point3d jigPoint)
        {
            AlignedDimension newDimLine = null; // editing
            AlignedDimension newDimLine2 = null; // editing
            Point3d guideLinePoint;
            Point3d movingPoint = jigPoint;
            Unit unit = InputData.Unit;
            double snapToAnotherDim1_1 = 1;
            double snapToAnotherDim1_2 = 1;

            switch (unit)
            {
                case Unit.MM:
                    snapToAnotherDim1_1 = _distance1;
                    snapToAnotherDim1_2 = _distance2;
                    break;

                case Unit.FT:
                    snapToAnotherDim1_1 = _distance1 * 12;
                    snapToAnotherDim1_2 = _distance2 * 12;
                    break;
            }

            if (_fixDimension1 && !_fixDimension2)
            {
                guideLinePoint = _guideLineA.GetClosestPointTo(movingPoint, true);
                Vector3d vectorTemp = guideLinePoint.GetVectorTo(movingPoint).GetNormal() * snapToAnotherDim1_1;
                movingPoint = guideLinePoint.Add(vectorTemp);

                newDimLine = new AlignedDimension()
                {
                    XLine1Point = movingPoint,
                    XLine2Point = guideLinePoint,
                    DimLinePoint = new Point3d((movingPoint.X + guideLinePoint.X) / 2, (movingPoint.Y + guideLinePoint.Y) / 2, 0),
                };
                newDimLine.DimensionText = ConvertInchToFtInch(guideLinePoint.DistanceTo(movingPoint).ToString("######0.0"));
                newDimLine.DimensionStyle = _doc.Database.Dimstyle;
            }
            else if (_showDim2 && _fixDimension2 && _guideLineB != null)
            {
                Point3d guideLinePointA = _guideLineA.GetClosestPointTo(movingPoint, true);
                Vector3d vectorTempA = guideLinePointA.GetVectorTo(movingPoint).GetNormal() * snapToAnotherDim1_1;

                Point3d offsetPointA = guideLinePointA.Add(vectorTempA); // Xline 1 point
                // The Xline runs parallel to guide line A through the offset point, so every point
                // on it lies at the first distance from line A's extension.
                Xline xlineA = new Xline() { BasePoint = offsetPointA };
                xlineA.UnitDir = _guideLineA.StartPoint.GetVectorTo(_guideLineA.EndPoint).GetNormal();

                Point3d guideLinePointB = _guideLineB.GetClosestPointTo(movingPoint, true);
                Vector3d vectorTempB = guideLinePointB.GetVectorTo(movingPoint).GetNormal() * snapToAnotherDim1_2;
                Point3d offsetPointB = guideLinePointB.Add(vectorTempB);

                Xline xlineB = new Xline();
                xlineB.BasePoint = offsetPointB;
                xlineB.UnitDir = _guideLineB.StartPoint.GetVectorTo(_guideLineB.EndPoint).GetNormal();

                Point3dCollection pcollection = new Point3dCollection();
                // OnBothOperands with two infinite Xlines finds their crossing, if any; parallel
                // guide lines give none.
                xlineA.IntersectWith(xlineB, Intersect.OnBothOperands, pcollection, IntPtr.Zero, IntPtr.Zero);
                if (pcollection.Count > 0)
                {
                    movingPoint = pcollection[0];

                    guideLinePointA = _guideLineA.GetClosestPointTo(movingPoint, true);
                    guideLinePointB = _guideLineB.GetClosestPointTo(movingPoint, true);
                }

                newDimLine = new AlignedDimension()
                {
                    XLine1Point = movingPoint,
                    XLine2Point = guideLinePointA,
                    DimLinePoint = new Point3d((movingPoint.X + guideLinePointA.X) / 2, (movingPoint.Y + guideLinePointA.Y) / 2, 0),
                };
                newDimLine.DimensionText = ConvertInchToFtInch(guideLinePointA.DistanceTo(movingPoint).ToString("######0.0"));

                newDimLine2 = new AlignedDimension()
                {
                    XLine1Point = movingPoint,
                    XLine2Point = guideLinePointB,
                    DimLinePoint = new Point3d((movingPoint.X + guideLinePointB.X) / 2, (movingPoint.Y + guideLinePointB.Y) / 2, 0),
                };
                newDimLine2.DimensionText = ConvertInchToFtInch(guideLinePointB.DistanceTo(movingPoint).ToString("######0.0"));
                newDimLine.DimensionStyle = _doc.Database.Dimstyle;
                newDimLine2.DimensionStyle = _doc.Database.Dimstyle;
            }

            return (newDimLine, newDimLine2, movingPoint);
        }

        /// <summary>
        /// Rounds to whole inches, then splits into feet and inches; for example, 126.4 rounds to
        /// 126, giving 10 feet with 6 left over, shown as 10'-6". In MM mode the input is returned
        /// unchanged, and unparsable text gives "Error".
        /// </summary>
        public static string ConvertInchToFtInch(string inchString)
        {
            if (InputData.Unit == Unit.MM)
            {
                return inchString;
            }
            if (double.TryParse(inchString, out double inch))
            {
                double totalInches = Math.Round(inch);
                int feet = (int)(totalInches / 12);
                double remainingInches = totalInches % 12;
                return $"{feet}'-{remainingInches:0.##}\"";
            }
            else
            {
                return "Error";
            }
        }
    }
}

/*
 * Runs an interactive rubber-band jig that builds a polyline one pick at a time. The last vertex
 * always follows the cursor: Sampler reads the cursor point, and Update passes it through
 * AlignPoint and the drawer's vertex strategy into that vertex. After each accepted pick, Move
 * either appends a new trailing vertex or merges collinear points. Move ends when IsDone closes
 * the outline or finds both ends on the snap polyline, when a keyword handler returns true, or on
 * Enter or Esc. Exceptions from HandleErrorCases and from unknown keywords propagate to the
 * caller.
 */
using System;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using TalsaNix.KeywordHandlers;
using TalsaNix.PromptHandler;
using NSVLibUtils;
using PelnoFen.Enums;

namespace TalsaNix {
    public class JigPolyline : EntityJig {
        protected IPolylineDrawer _drawer;
        protected IPlSetting _setting;
        protected Editor _ed;
        protected Unit _unit;
        protected Polyline _plToSnapTo;
        /// <summary>
        /// Holds the unit distance for both vector and point equality. Its EqualPoint value decides
        /// when a pick closes onto vertex 0 and when the first point snaps to the snap polyline.
        /// </summary>
        protected Tolerance _tolerance;
        protected IJigOptionPL _jigOptions;
        /// <summary>
        /// The last cursor point read by Sampler; Update aligns it and writes it into the trailing
        /// vertex.
        /// </summary>
        protected Point3d _movingPoint;
        protected PLKeywordHandler _keywordHandler;
        /// <summary>
        /// When set, ending with Enter clears the polyline back to one vertex instead of keeping an
        /// open outline.
        /// </summary>
        private readonly bool _mustClose;

        public Polyline Result => Entity as Polyline;

        /// <summary>
        /// The settings object creates the jig entity, so a missing layer makes construction throw.
        /// </summary>
        public JigPolyline(IPlSetting setting, IPolylineDrawer drawer, Unit unit, IJigOptionPL jigOptions,
            PLKeywordHandler keywordHandler, Polyline plToSnapTo = null, bool mustClose = false) : base(
            setting.SetInitialPL()) {
            _setting = setting;
            _drawer = drawer;
            _ed = Application.DocumentManager.MdiActiveDocument.Editor;
            _unit = unit;
            _plToSnapTo = plToSnapTo;
            _jigOptions = jigOptions;
            _keywordHandler = keywordHandler;

            _tolerance = unit == Unit.Metric
                ? new Tolerance(CONSTANTS.METRIC_TOLERANCE, CONSTANTS.METRIC_TOLERANCE)
                : new Tolerance(CONSTANTS.IMPERIAL_TOLERANCE, CONSTANTS.IMPERIAL_TOLERANCE);
            // Vertex 0 starts at the origin and follows the cursor until the first pick, because
            // Update writes to index 0 while it is the only vertex.
            Result.AddVertexAt(0, Point2d.Origin, 0, 0, 0);
            _mustClose = mustClose;
        }

        public void SetStartPoint(Point3d startPoint) {
            // Only works before any pick: fixing vertex 0 and appending a trailing vertex makes
            // the next pick the second point.
            if (Result.NumberOfVertices > 1) return;
            Result.SetPointAt(0, startPoint.Convert2d());
            AddDummyVertex();
        }

        protected override SamplerStatus Sampler(JigPrompts prompts) {
            var jigOptions = _jigOptions.GetPrompt(Result);
            // This replaces the UserInputControls chosen by the prompt provider with
            // NullResponseAccepted alone, so pressing Enter ends input.
            jigOptions.UserInputControls = UserInputControls.NullResponseAccepted;
            var res = prompts.AcquirePoint(jigOptions);
            if (res.Status == PromptStatus.Keyword) return SamplerStatus.OK;
            // Enter drops the trailing cursor vertex and keeps the clicked points; Esc, handled
            // below, clears everything except vertex 0.
            if (res.Status == PromptStatus.None) {
                if (Result.NumberOfVertices > 1) {
                    Result.RemoveVertexAt(Result.NumberOfVertices - 1);
                }

                return SamplerStatus.Cancel;
            }

            if (res.Status == PromptStatus.Cancel) {
                LocalUtils.Clear(Result);
                return SamplerStatus.Cancel;
            }

            if (res.Status == PromptStatus.OK) {
                _movingPoint = res.Value;
                return SamplerStatus.OK;
            }

            return SamplerStatus.Cancel;
        }

        protected override bool Update() {
            Result.SetPointAt(Math.Max(Result.NumberOfVertices - 1, 0), AlignPoint(_movingPoint));
            return true;
        }

        /// <summary>
        /// Appends the vertex that follows the cursor; its (0,0) value is overwritten by Update on
        /// the next sample.
        /// </summary>
        protected void AddDummyVertex() {
            Result.AddVertexAt(Result.NumberOfVertices, new Point2d(0, 0), 0, 0, 0);
        }

        /// <summary>
        /// Never shrinks the polyline below two vertices; whenever two remain after the check, it
        /// prints a notice instead.
        /// </summary>
        protected void RemoveDummyVertex() {
            if (Result.NumberOfVertices > 2) {
                Result.RemoveVertexAt(Result.NumberOfVertices - 1);
            }

            if (Result.NumberOfVertices == 2) {
                _ed.WriteMessage("Starting operation has been reached. unable to undo.");
            }
        }

        public void Move() {
            while (true) {
                var res = _ed.Drag(this);
                if (res.Status == PromptStatus.Cancel) {
                    if (HandleNotOk(res)) return;
                }
                else if (res.Status == PromptStatus.None)
                {
                    if (_mustClose) LocalUtils.Clear(Result);
                    return;
                }
                else if (res.Status == PromptStatus.Keyword) {
                    // Undo returns false and the loop continues; the Close handlers return true
                    // and end the jig.
                    if (HandleKeyword(res.StringResult)) return;
                }
                else if (res.Status == PromptStatus.OK) {
                    // The accepted pick already sits in the trailing vertex; IsDone may close or
                    // finish the outline before a new trailing vertex is added.
                    if (IsDone()) return;
                    HandleErrorCases();

                    int n = Result.NumberOfVertices;

                    // With fewer than three vertices there is nothing to merge, so a new trailing
                    // vertex is added.
                    if (n < 3) {
                        AddDummyVertex();
                    }
                    else if (AreOnTheSameLine(Result.GetPoint2dAt(n - 1), Result.GetPoint2dAt(n - 2),
                                 Result.GetPoint2dAt(n - 3))) {
                        // When the last three points are collinear, the middle one takes the new
                        // pick and no vertex is added. For example, (0,0),(5,0),(10,0) becomes
                        // (0,0),(10,0),(10,0), and the last copy then follows the cursor.
                        Result.SetPointAt(n - 2, Result.GetPoint2dAt(n - 1));
                    }
                    else {
                        AddDummyVertex();
                    }
                }


            }
        }

        private void HandleErrorCases() {
            int n = Result.NumberOfVertices;
            if (n > 2) {
                // Throws when, with more than two vertices, the last pick lies within tolerance of
                // vertex 0.
                if (Result.GetPoint2dAt(0)
                    .IsEqualTo(Result.GetPoint2dAt(n - 1), _tolerance)) throw new Exception("Polyline Not Valid");
            }

            if (_plToSnapTo == null)
                return;
            int flag = 0;
            if (Check.IsPointOnPolyline(_plToSnapTo, Result.GetPoint3dAt(0))) {
                flag++;
            }

            if (Check.IsPointOnPolyline(_plToSnapTo, Result.GetPoint3dAt(n - 1))) {
                flag++;
            }

            if (flag > 2) {
                throw new Exception("Polyline Not Valid");
            }
        }

        private bool IsDone() {
            int n = Result.NumberOfVertices;

            // Without a snap polyline at least three vertices are needed, so a second point
            // clicked on top of the start is not taken as closing.
            if (Result.NumberOfVertices < 3 && _plToSnapTo == null) return false;

            if (Result.NumberOfVertices < 2) return false;

            // With a snap polyline, the outline is complete and left open once both its first and
            // last vertex lie on that polyline.
            if (_plToSnapTo != null) {
                var flag = 0;
                if (Check.IsPointOnPolyline(_plToSnapTo, Result.GetPoint3dAt(0))) {
                    flag++;
                }

                if (Check.IsPointOnPolyline(_plToSnapTo, Result.GetPoint3dAt(n - 1))) {
                    flag++;
                }

                if (flag == 2) {
                    return true;
                }
            }

            // For example, with the metric tolerance of 50, start (0,0) and a pick at (30,20) are
            // 36 apart: that pick is removed and the drawer closes the outline back to vertex 0.
            if (Result.GetPoint2dAt(0).IsEqualTo(Result.GetPoint2dAt(n - 1), _tolerance)) {
                RemoveDummyVertex();
                _drawer.Close(Result);
                return true;
            }

            return false;
        }

        protected Point2d AlignPoint(Point3d movingPoint) {
            int n = Result.NumberOfVertices;
            // The previous fixed vertex is n - 2, because n - 1 is the trailing vertex being
            // placed.
            if (n > 1) {
                return _drawer.AddVertex(Result.GetPoint3dAt(n - 2), movingPoint, _unit, _plToSnapTo);
            }

            // The very first point snaps to the snap polyline when it is close enough.
            if (n == 1 && _plToSnapTo != null) {
                return AlignFirstPoint(movingPoint.Convert2d());
            }


            return movingPoint.Convert2d();
        }

        private Point2d AlignFirstPoint(Point2d firstPoint) {
            var closestPointOnPliline = _plToSnapTo.GetClosestPointTo(firstPoint.Convert3d(), false);
            var closestPoint = closestPointOnPliline.Convert2d();
            // Snapping needs a distance strictly below EqualPoint: with the metric tolerance, 49.9
            // snaps and 50 does not.
            if (closestPoint.GetDistanceTo(firstPoint) < _tolerance.EqualPoint) return closestPoint;
            else return firstPoint;
        }

        private bool HandleNotOk(PromptResult res) {
            return true;
        }

        private bool HandleKeyword(string keyword) {
            return _keywordHandler.Handle(Result, keyword);
        }

        /// <summary>
        /// The points nearest to and farthest from the origin become the ends of a temporary line.
        /// Every point is then tested against that line with Check.IsPointOnLine. With no points,
        /// Aggregate throws.
        /// </summary>
        public static bool AreOnTheSameLine(params Point2d[] points) {
            var min = points.Aggregate((pt1, pt2) =>
                pt1.GetDistanceTo(Point2d.Origin) < pt2.GetDistanceTo(Point2d.Origin) ? pt1 : pt2);
            var max = points.Aggregate((pt1, pt2) =>
                pt1.GetDistanceTo(Point2d.Origin) < pt2.GetDistanceTo(Point2d.Origin) ? pt2 : pt1);
            using (var line = new Line(min.Convert3d(), max.Convert3d())) {
                foreach (var p in points) {
                    if (!Check.IsPointOnLine(p.Convert3d(), line)) return false;
                }

                return true;
            }
        }
    }
}

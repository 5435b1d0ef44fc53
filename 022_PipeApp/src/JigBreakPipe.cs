/*
 * Lets the user place a pair of break-pipe block references along a polyline pipe by dragging,
 * with keywords to change their spacing and scale. Move first builds both references centred on a
 * point of the pipe, then repeats the drag until OK or Cancel. Sampler moves each cursor point
 * onto the pipe and shifts the pair around it, and WorldDraw previews them. The references are
 * never added to the database here; they stay in BlkRefPair.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using System;
using System.Linq;


namespace PipeApp
{
    public class JigBreakPipe : DrawJig
    {
        public (BlockReference, BlockReference) BlkRefPair;
        Document _dwg;
        Editor _ed;
        Database _db;
        Point3d _movingPoint;
        /// <summary>
        /// Total spacing between the two references along the pipe; each sits half of it from the
        /// centre point.
        /// </summary>
        public double Distance;
        double _scale;
        Polyline _prettyPipe;
        Transaction _tr;
        public JigBreakPipe(Polyline pipe)
        {
            try
            {
                _dwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.GetDocument(pipe.Database);
                _db = _dwg.Database;
                _ed = _dwg.Editor;
                // This is null when no transaction is open; GetInitialScale reads an existing
                // reference through it.
                _tr = _db.TransactionManager.TopTransaction;
                _prettyPipe = pipe;
                // Starting drag point: parameter 0.5 on a polyline lies halfway along its first
                // segment.
                _movingPoint = _prettyPipe.GetPointAtParameter(0.5);
            }
            catch (Exception e)
            {
                throw new Exception("Error while adding creating break pipe block reference: " + e.Message);
            }
        }

        private double GetInitialScale(ObjectId blkDef)
        {
            // DXF code 0 filters by entity type and code 2 by block name, so this finds every
            // inserted Break Pipe reference in the drawing.
            PromptSelectionResult promptSelectionResult = _ed.SelectAll(new SelectionFilter(new TypedValue[]
                {
                    new TypedValue(0,"INSERT"),
                    new TypedValue(2, "Break Pipe")
                }));
            if (promptSelectionResult.Status == PromptStatus.OK)
            {
                ObjectId[] objects = promptSelectionResult.Value.GetObjectIds();
                // Reversing makes index 0 the last id in the selection, and its X scale is reused
                // so new breaks match that one.
                objects = Enumerable.Reverse(objects).ToArray();
                var blkRef = (_tr.GetObject(objects[0], OpenMode.ForWrite) as BlockReference);
                var scale = blkRef.ScaleFactors;
                return scale[0];
            }
            // With no existing reference, the scale is sized from the view: a horizontal line
            // through the midpoint of the first two returned points measures the view width.
            Point3dCollection lastRegenRectangle = NSVLibUtils.ScreenSizeUtils.GetScreenCoordinate(_dwg);
            Line inBoundingBox = new Line(lastRegenRectangle[0], lastRegenRectangle[1]);
            Point3d ptOnLine = inBoundingBox.GetPointAtDist(inBoundingBox.Length / 2);
            Line line = new Line(new Point3d(lastRegenRectangle[0].X, ptOnLine.Y, 0), new Point3d(lastRegenRectangle[1].X, ptOnLine.Y, 0));

            using (var blkRef = new BlockReference(ptOnLine, blkDef))
            {
                Extents3d extents3D = blkRef.GeometricExtents;
                Line line1 = new Line(new Point3d(extents3D.MinPoint.X, ptOnLine.Y, 0), new Point3d(extents3D.MaxPoint.X, ptOnLine.Y, 0));
                line1.ColorIndex = 1;
                // This is the ratio of view width to the block's unscaled width; dividing by 40
                // makes the block about a fortieth of the view wide. Example: a view 800 wide and
                // a block 2 wide give 400, then scale 10, so the block draws 20 wide.
                double eScale = line.Length / line1.Length;
                int desireSize = 40;
                return eScale / desireSize;
            }
        }

        public PromptResult Move(double distance = 0)
        {
            Distance = distance;
            CreateInitialBlockRef();
            PromptResult promptResult;

            // Keyword handling breaks out of the switch, not the loop, so the drag restarts with
            // the new value; any status other than OK, Cancel or Keyword also starts another drag.
            while (true)
            {
                promptResult = _ed.Drag(this);
                switch (promptResult.Status)
                {
                    case PromptStatus.Cancel:
                    case PromptStatus.OK:
                        {
                            return promptResult;
                        }
                    case PromptStatus.Keyword:
                        {
                            // Any keyword other than Distance is handled as Scale, the only other
                            // keyword Sampler offers.
                            if (promptResult.StringResult == "Distance")
                            {
                                PromptDoubleOptions promptDistance = new PromptDoubleOptions("\nEnter new pipe distance");
                                promptDistance.DefaultValue = Distance;
                                promptDistance.AllowNegative = false;
                                promptDistance.AllowNone = false;
                                promptDistance.AllowZero = false;
                                PromptDoubleResult doubleRes = _ed.GetDouble(promptDistance);
                                if (doubleRes.Status == PromptStatus.OK)
                                {
                                    // A declined prompt keeps the old distance; the new one only
                                    // takes effect when the next sample moves the pair.
                                    Distance = doubleRes.Value;
                                }
                            }
                            else
                            {
                                PromptDoubleOptions promptScale = new PromptDoubleOptions("\nEnter new block scale");
                                promptScale.DefaultValue = _scale;
                                promptScale.AllowNegative = false;
                                promptScale.AllowNone = false;
                                promptScale.AllowZero = false;
                                PromptDoubleResult doubleRes = _ed.GetDouble(promptScale);
                                if (doubleRes.Status == PromptStatus.OK)
                                {
                                    _scale = doubleRes.Value;
                                    var blkRef1 = BlkRefPair.Item1;
                                    var blkRef2 = BlkRefPair.Item2;
                                    var scale = new Scale3d(_scale);
                                    blkRef2.ScaleFactors = scale;
                                    blkRef1.ScaleFactors = scale;
                                }
                            }
                            break;
                        }
                }
            }
        }

        private void CreateInitialBlockRef()
        {
            if(Distance == 0)
            {
                // Default spacing is a fifth of the pipe length; a 100-unit pipe gives 20, so each
                // reference sits 10 from the centre point.
                Distance = _prettyPipe.Length / 5;
            }

            var breakPipeBlk = NSVLibUtils.BlockDefs.GetBreakPipe();
            // Direction is the straight chord from StartPoint to EndPoint, so on a polyline with
            // bends the offset and rotation follow that chord rather than the segment under the
            // cursor.
            Vector3d distnaceFromCenterVector = _prettyPipe.StartPoint.GetVectorTo(_prettyPipe.EndPoint).GetNormal() * Distance / 2;

            double radAngle = new Line(_prettyPipe.StartPoint, _prettyPipe.EndPoint).Angle;
            _scale = GetInitialScale(breakPipeBlk);

            BlkRefPair.Item1 = new BlockReference(_movingPoint + distnaceFromCenterVector, breakPipeBlk);
            BlkRefPair.Item2 = new BlockReference(_movingPoint + -distnaceFromCenterVector, breakPipeBlk);
            BlkRefPair.Item1.Rotation = BlkRefPair.Item2.Rotation = radAngle;

            var blkRef1 = BlkRefPair.Item1;
            var blkRef2 = BlkRefPair.Item2;
            var scale = new Scale3d(_scale);

            blkRef2.ScaleFactors = scale;
            blkRef1.ScaleFactors = scale;
        }

        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            JigPromptPointOptions option = new JigPromptPointOptions("\nInsert Break Point");
            option.SetMessageAndKeywords("Insert Break Point or [Scale/Distance]", "Scale Distance");
            PromptPointResult result = prompts.AcquirePoint(option);

            // Compared before the status check, and against the raw cursor point stored below
            // rather than the projected one.
            if (_movingPoint == result.Value)
            {
                return SamplerStatus.NoChange;
            }

            if (result.Status == PromptStatus.OK)
            {
                // GetClosestPointTo with extend false keeps the centre on the polyline itself,
                // even when the cursor is past an end.
                Point3d projection = GetReflectionOnPrettyPipe(result.Value);
                UpdateBlockRefPosition(projection);
                _movingPoint = result.Value;
                return SamplerStatus.OK;
            }

            return SamplerStatus.Cancel;
        }

        private void UpdateBlockRefPosition(Point3d pointer)
        {
            Vector3d distnaceFromCenterVector = _prettyPipe.StartPoint.GetVectorTo(_prettyPipe.EndPoint).GetNormal() * Distance/2;
            BlkRefPair.Item1.Position = pointer + distnaceFromCenterVector;
            BlkRefPair.Item2.Position = pointer + -distnaceFromCenterVector;
        }

        private Point3d GetReflectionOnPrettyPipe(Point3d pointerPosition)
        {
            return _prettyPipe.GetClosestPointTo(pointerPosition, false);
        }

        protected override bool WorldDraw(WorldDraw draw)
        {
            if(BlkRefPair.Item1!=null)
                draw.Geometry.Draw(BlkRefPair.Item1);

            if (BlkRefPair.Item2 != null)
                draw.Geometry.Draw(BlkRefPair.Item2);

            return true;
        }
    }

}

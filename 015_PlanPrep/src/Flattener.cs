/*
 * Brings drawing entities down onto the Z 0 plane. TryFlatten first turns an entity so its plane
 * normal points along world Z (ZAxisAllign), then per type either rewrites its coordinates
 * directly or reads one height and shifts the whole entity down by it. Block references go to
 * FlatNestedEntitiesInBlock, which opens the block definition in its own transaction and sends
 * each contained entity back through TryFlatten, recursing into nested blocks. The document,
 * database and editor are kept in static fields set by TryFlatten, so TryFlatten must have run
 * before the block routine or ZAxisAllign's error path uses them.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System;
using Autodesk.AutoCAD.Geometry;

namespace PlanPrep
{
    class Flattener
    {
        /// <summary>
        /// Shared by every call, including recursive ones; each TryFlatten call overwrites them
        /// with the document it is given.
        /// </summary>
        static Document _doc;
        static Database _db;
        static Editor _ed;
        public static void TryFlatten(Entity entity, Document doc)
        {
            try
            {
                // Viewports are left untouched, before any alignment is attempted.
                if (entity is Viewport) { return; }
                // Tilted entities are turned first, so the height read below is measured along
                // world Z for an entity lying parallel to the XY plane.
                ZAxisAllign(entity);
                _doc = doc;
                _db = doc.Database;
                _ed = doc.Editor;
                if ( entity == null || entity.IsDisposed)
                {
                    throw new ArgumentNullException("entity");
                }

               
                // Height to remove; it stays 0 for cases that already rewrote their coordinates,
                // so the final shift is skipped for them.
                double height = 0;
                // Case order matters: the three specific dimension types must come before the
                // general Dimension case, which catches every other dimension type by its
                // Elevation.
                switch (entity)
                {
                    case DBPoint dbPoint:
                        // Points are set to Z 0 directly and skip the shift at the end.
                        dbPoint.Position = Flatten(dbPoint.Position);
                        return;
                    case Arc arc:
                        if (arc.Center.Z != 0)
                        {
                            height = arc.Center.Z;
                            break;
                        }
                        break;
                    case Circle circle:
                        height = circle.Center.Z;
                        break;

                    case Ellipse ellipse:
                        height = ellipse.Center.Z;
                        break;

                    case Polyline polyLine:
                        // Only polylines with a nonzero elevation are changed: each vertex is
                        // rewritten from its X and Y, then elevation and normal are reset, so
                        // height stays 0 and no shift follows.
                        if (polyLine.Elevation != 0)
                        {

                            for (int i = 0; i < polyLine.NumberOfVertices; i++)
                            {
                                Point3d point = polyLine.GetPoint3dAt(i);
                                polyLine.SetPointAt(i, new Point2d(point.X, point.Y));
                            }
                            

                            polyLine.Elevation = 0;
                            polyLine.Normal = new Vector3d(0, 0, 1);
                            height = 0;
                            break;
                        }
                        break;

                    case Polyline2d polyline2D:
                        height = polyline2D.Elevation;
                        break;

                    case RotatedDimension rotatedDimension:
                        height = rotatedDimension.Elevation;
                        // Dimension points are first put at the dimension's elevation so the whole
                        // dimension lies in one plane; the shift at the end then lowers it by that
                        // amount, e.g. elevation 3 gives points at Z 3 moved by -3.
                        rotatedDimension.XLine1Point = new Point3d(rotatedDimension.XLine1Point.X, rotatedDimension.XLine1Point.Y, height);
                        rotatedDimension.XLine2Point = new Point3d(rotatedDimension.XLine2Point.X, rotatedDimension.XLine2Point.Y, height);
                        rotatedDimension.DimLinePoint = new Point3d(rotatedDimension.DimLinePoint.X, rotatedDimension.DimLinePoint.Y, height);
                        break;

                    case OrdinateDimension ordinateDimension:
                        height = ordinateDimension.Elevation;
                        ordinateDimension.LeaderEndPoint = new Point3d(ordinateDimension.LeaderEndPoint.X, ordinateDimension.LeaderEndPoint.Y, height);
                        ordinateDimension.Origin = new Point3d(ordinateDimension.Origin.X, ordinateDimension.Origin.Y, height);
                        ordinateDimension.DefiningPoint = new Point3d(ordinateDimension.DefiningPoint.X, ordinateDimension.DefiningPoint.Y, height);
                        break;

                    case AlignedDimension alignedDimension:
                        height = alignedDimension.Elevation;
                        alignedDimension.XLine1Point = new Point3d(alignedDimension.XLine1Point.X, alignedDimension.XLine1Point.Y, height);
                        alignedDimension.XLine2Point = new Point3d(alignedDimension.XLine2Point.X, alignedDimension.XLine2Point.Y, height);
                        alignedDimension.DimLinePoint = new Point3d(alignedDimension.DimLinePoint.X, alignedDimension.DimLinePoint.Y, height);
                        break;

                    case Line line:
                        // Line endpoints are set to Z 0 directly, leaving height at 0.
                        line.EndPoint = new Point3d(line.EndPoint.X, line.EndPoint.Y, 0);
                        line.StartPoint = new Point3d(line.StartPoint.X, line.StartPoint.Y, 0);
                        break;

                    case Mline mline:
                        height = mline.VertexAt(0).Z;
                        break;

                    case Ray ray:
                        height = ray.BasePoint.Z;
                        break;

                    case Xline xline:
                        height = xline.BasePoint.Z;
                        break;

                    case BlockReference bRef:
                        if (!bRef.Normal.IsParallelTo(new Vector3d(0, 0, 1)))
                        {
                            Vector3d axis = bRef.Normal.CrossProduct(new Vector3d(0, 0, 1));
                            // The smaller of the angle and its supplement is used, so a normal 150
                            // degrees from Z gives a 30 degree rotation about the axis
                            // perpendicular to both, pivoting on the upper corner of the extents.
                            double ang = Math.Min(bRef.Normal.GetAngleTo(new Vector3d(0, 0, 1)), Math.PI - bRef.Normal.GetAngleTo(new Vector3d(0, 0, 1)));
                            Matrix3d rotation = Matrix3d.Rotation(ang, axis, bRef.GeometricExtents.MaxPoint);
                            bRef.TransformBy(rotation);
                        }
                        // Block contents are handled by the block routine, which also lowers the
                        // reference itself; the common shift below is skipped.
                        FlatNestedEntitiesInBlock(bRef);
                        return;
                    case DBText dbText:
                        height = dbText.Position.Z;
                        break;

                    case MText mText:
                        height = mText.Location.Z;
                        break;

                    case Dimension dimension:
                        height = dimension.Elevation;
                        break;

                    case Leader leader:
                        for (int i = 0; i < leader.NumVertices; i++)
                        {
                            Point3d point = leader.VertexAt(i);
                            leader.SetVertexAt(i, new Point3d(point.X, point.Y, 0));
                        }

                        // Read after the loop, so it reflects the first vertex already set to Z 0.
                        height = leader.StartPoint.Z;
                        break;


                    case MLeader mLeader:
                        try
                        {
                            height = mLeader.GetFirstVertex(0).Z;
                            break;
                        }
                        catch
                        {
                            _ed.WriteMessage("There is a problem");
                            break;
                        }
                    case Region region:
                        height = region.GetPlane().PointOnPlane.Z;
                        break;

                    case Solid solid:
                        height = solid.GetPointAt(0).Z;
                        break;

                    case Spline spline:
                        // Control points off zero are brought to it, from above or below.
                        for (int i = 0; i < spline.NumControlPoints; i++)
                        {
                            Point3d point = spline.GetControlPointAt(i);
                            if (point.Z != 0)
                            {
                                spline.SetControlPointAt(i, new Point3d(point.X, point.Y, 0));
                            }
                        }

                        // Fit points are all rewritten, unlike control points; the spline then
                        // returns without the common shift.
                        for (int i = 0; i < spline.NumFitPoints; i++)
                        {
                            Point3d point = spline.GetFitPointAt(i);
                            spline.SetFitPointAt(i, new Point3d(point.X, point.Y, 0));

                        }

                        return;

                    case Hatch hatch:
                        height = hatch.Elevation;
                        break;

                    case RasterImage raster:
                        height = raster.Position.Z;
                        break;
                    // Other entity types keep only the alignment done above.
                    default:
                        return;
                       
                }

                // Every case that fell through with a nonzero height is moved down by it, e.g. a
                // circle centred at Z 5 is displaced by (0, 0, -5).
                if (height != 0)
                {
                    double move = -1 * height;
                    entity.TransformBy(Matrix3d.Displacement(new Vector3d(0, 0, 1) * move));
                }

            }
            catch (Exception ex)
            {
                // Any failure is shown in a dialog and not rethrown, so the exception does not
                // reach the caller.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog($"Operation is broken {ex}");
            }
        }
        /// <summary>
        /// Lowers a block reference to Z 0 and flattens every entity in its definition, recursing
        /// into nested references.
        /// </summary>
        private static void FlatNestedEntitiesInBlock(BlockReference br)
        {

            // Runs in its own transaction; the finally block commits it on every exit, including
            // the early returns and a rethrown exception.
            using (Transaction tr = _db.TransactionManager.StartTransaction())
            {

                try
                {
                    // Only the reference's insertion point is lowered here, with a very tight
                    // tolerance.
                    if (Math.Abs(br.Position.Z) > 1e-12)
                    {
                        br.TransformBy(Matrix3d.Displacement(new Vector3d(0, 0, 1) * -br.Position.Z));
                    }
                    
                    ObjectId brBlockTableRecordObjectId = br.BlockTableRecord;
                    BlockTableRecord blockTableRecord;
                    // A non-null definition is opened for writing; anonymous definitions are left
                    // alone.
                    if (!brBlockTableRecordObjectId.IsNull)
                    {
                        blockTableRecord = (BlockTableRecord)tr.GetObject(brBlockTableRecordObjectId, OpenMode.ForWrite);
                        if (blockTableRecord.IsAnonymous) { return; }
                    }
                    else if (br.BlockName == "*Model Space" || brBlockTableRecordObjectId.IsNull)
                    {
                        // When the definition id is null, the anonymous, then the dynamic, then
                        // again the anonymous definition id are tried in turn; if all are null
                        // nothing is flattened.
                        brBlockTableRecordObjectId = br.AnonymousBlockTableRecord;
                        if (!brBlockTableRecordObjectId.IsNull)
                        {
                            blockTableRecord = (BlockTableRecord)tr.GetObject(brBlockTableRecordObjectId, OpenMode.ForWrite);
                        }
                        else if (!(brBlockTableRecordObjectId = br.DynamicBlockTableRecord).IsNull)
                        {
                            blockTableRecord = (BlockTableRecord)tr.GetObject(brBlockTableRecordObjectId, OpenMode.ForWrite);
                        }
                        else if (!(brBlockTableRecordObjectId = br.AnonymousBlockTableRecord).IsNull)
                        {
                            blockTableRecord = (BlockTableRecord)tr.GetObject(brBlockTableRecordObjectId, OpenMode.ForWrite);
                        }
                        else { return; }
                    }
                    else { return; }


                    // Changes are made to the definition, so every reference to the same block
                    // sees them.
                    foreach (ObjectId id in blockTableRecord)
                    {
                        Entity ent = (Entity)tr.GetObject(id, OpenMode.ForWrite);
                        // Attribute definitions are skipped.
                        if (!(ent is AttributeDefinition))
                        {
                            switch (ent)
                            {
                                case BlockReference blockReference:

                                    // Nested references already facing Z only need lowering, with
                                    // a looser 1e-5 tolerance; tilted ones are aligned instead.
                                    if (blockReference.Normal.IsParallelTo(new Vector3d(0, 0, 1)))
                                    {
                                        if (Math.Abs(blockReference.Position.Z) > 1e-5)
                                        {
                                            blockReference.TransformBy(Matrix3d.Displacement(new Vector3d(0, 0, 1) * -blockReference.Position.Z));
                                        }
                                    }
                                    else
                                    {
                                        ZAxisAllign(blockReference);
                                    }

                                    // Recursion continues into each nested definition.
                                    FlatNestedEntitiesInBlock(blockReference);
                                    break;

                                default:
                                    // Other entities get the same per-type treatment as top-level
                                    // ones; TryFlatten resets the static fields to the same
                                    // document.
                                    Flattener.TryFlatten(ent, _doc);
                                    break;
                            }
                        }

                    }
                } catch (Exception)
                {
                    // The finally commit runs before the exception propagates, and a TryFlatten
                    // caller then reports it in its dialog.
                    throw;
                }
               
                finally
                {
                   tr.Commit();
                }
                
            }
        }
        static Point3d Flatten(Point3d point)
        {
            // Keeps X and Y and drops Z, e.g. (2, 3, 7) becomes (2, 3, 0).
            point = new Point3d(point.X, point.Y, 0);
            return point;
        }
        public static void ZAxisAllign(Entity ent)
        {
            try
            {
                // Normal of the entity's plane; entities with no single plane cause an exception
                // caught below.
                Vector3d ogU = ent.GetPlane().Normal;
                if (!ogU.IsParallelTo(new Vector3d(0, 0, 1)))
                {
                    // Maps a frame whose Z axis is the entity normal onto world X, Y, Z at the
                    // origin, e.g. normal (1, 0, 0) becomes (0, 0, 1); the frame's X and Y are an
                    // arbitrary perpendicular pair, so the resulting rotation about Z is not
                    // controlled.
                    Matrix3d ucsM = Matrix3d.AlignCoordinateSystem(
                                        Point3d.Origin,
                                        ogU.GetPerpendicularVector().GetNormal(), 
                                        ogU.CrossProduct(ogU.GetPerpendicularVector()).GetNormal(),
                                        ogU, 
                                        Point3d.Origin,
                                        Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis); ;
                    ent.TransformBy(ucsM);
                }

            }
            catch (Exception ex)
            {
                // Failures are written to the command line instead of thrown; this relies on _doc
                // having been set by an earlier TryFlatten.
                _doc.Editor.WriteMessage("\n" + ex.Message);
            }

        }
    }
}

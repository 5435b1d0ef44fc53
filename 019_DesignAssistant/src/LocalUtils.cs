/*
 * Helpers for a plugin that works on the active AutoCAD document's database: loading a linetype
 * when it is missing, measuring from a point to straight polyline segments, mapping block names to
 * an "Intermediate" variant looked up through BlockDefs, rounding points, switching entity
 * visibility, and testing whether a region has a single circular edge. Methods that touch the
 * database open their own transaction on the active document and commit it before returning. The
 * ObjectId overload of GetIntermidiateBlock reads a name and hands it to the string overload,
 * which renames it with GetIntermiateName before the lookup.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using System;

namespace Design_Assistant
{
    internal class LoadLineType
    {
        public LoadLineType()
        {
        }

        /// <summary>
        /// Loads the named linetype from acad.lin into the active drawing when it lacks it, and
        /// returns the name for an entity's Linetype.
        /// </summary>
        public static string LineType(string lineTypeName)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                // The table is opened only to test for the name; LoadLineTypeFile adds the record
                // itself.
                var lineTypes = (LinetypeTable)tr.GetObject(db.LinetypeTableId, OpenMode.ForRead);
                if (!lineTypes.Has(lineTypeName))
                    db.LoadLineTypeFile(lineTypeName, "acad.lin");
                tr.Commit();
            }
            return lineTypeName;
        }
    }
    public static class LocalUtils
    {
        /// <summary>
        /// Returns the closest point on any segment, not a distance. The start value is pt shifted
        /// by MAXVALUE on every axis, about 173205 units away by default, so it is returned
        /// unchanged when no segment point is nearer, for example when there are no segments.
        /// </summary>
        public static Point3d FindReflectionOnPolyline(Point3d pt, Polyline pl, double MAXVALUE = 100000)
        {
            Point3d result = pt.Add(new Vector3d(MAXVALUE, MAXVALUE, MAXVALUE));
            // Segment count: an open polyline with 4 vertices has 3 segments; a closed one has 4,
            // the last running back to the first vertex.
            for (int i = 0; i < (pl.Closed ? pl.NumberOfVertices : pl.NumberOfVertices - 1); i++)
            {
                var p = pl.GetLineSegmentAt(i).GetClosestPointTo(pt).Point;
                // Strict comparison, so on a tie the earlier segment's point is kept.
                if (p.DistanceTo(pt) < result.DistanceTo(pt))
                {
                    result = p;
                }
            }
            return result;
        }

        /// <summary>
        /// Returns ObjectId.Null when BlockDefs has no block under the mapped name.
        /// </summary>
        internal static ObjectId GetIntermidiateBlock(string blkName)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            string intBlkName = GetIntermiateName(blkName);
            if (!BlockDefs.TryGetBlock(intBlkName, out ObjectId blkId))
            {
                return ObjectId.Null;
            }
            return blkId;
        }

        /// <summary>
        /// The id must belong to a BlockTableRecord; any other object makes the cast null and
        /// reading Name throws. The name lookup runs inside this transaction.
        /// </summary>
        internal static ObjectId GetIntermidiateBlock(ObjectId blkRefID)
        {
            ObjectId blkId;
            using (Transaction Tx = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                string blkName = (Tx.GetObject(blkRefID, OpenMode.ForWrite) as BlockTableRecord).Name;
                blkId = GetIntermidiateBlock(blkName);
                Tx.Commit();
            }
            return blkId;
        }

        /// <summary>
        /// The checks are case-sensitive and run in order. "Pipe_ordinary" gives
        /// "Pipe_Intermediate", with every "ordinary" replaced. A name with lowercase
        /// "intermediate" or with "high" comes back unchanged, and any other name gives "".
        /// </summary>
        internal static string GetIntermiateName(string ordinaryName)
        {
            if (ordinaryName.Contains("intermediate"))
            {
                return ordinaryName;
            }
            else if (ordinaryName.Contains("high"))
            {
                return ordinaryName;
            }
            else if (ordinaryName.Contains("ordinary"))
            {
                ordinaryName = ordinaryName.Replace("ordinary", "Intermediate");
            }
            else
            {
                return "";
            }
            return ordinaryName;
        }

        internal static Point3d RoundPoint(Point3d point)
        {
            // Rounds each coordinate to 3 decimals with Math.Round's default midpoint-to-even
            // rule, so 1.23456 becomes 1.235.
            return new Point3d(Math.Round(point.X, 3), Math.Round(point.Y, 3), Math.Round(point.Z, 3));
        }

        /// <summary>
        /// Every change is made in one transaction, so all entities are updated together when it
        /// commits. Each entity is reopened by its ObjectId for writing.
        /// </summary>
        internal static void ToggleEntitesVisibilityState(System.Collections.Generic.IEnumerable<Entity> entities, bool visible)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction Tx = db.TransactionManager.StartTransaction())
            {
                foreach (Entity entity in entities)
                {
                    // These checks come before GetObject, which needs a database-resident object
                    // with a valid id.
                    if (entity == null || entity.Database == null || entity.ObjectId == ObjectId.Null)
                    {
                        continue;
                    }
                    // Erased entities are disposed and left out rather than reopened.
                    if (entity.IsErased)
                    {
                        entity.Dispose();
                        continue;
                    }
                    Entity ent = Tx.GetObject(entity.ObjectId, OpenMode.ForWrite) as Entity;
                    ent.Visible = visible;
                }
                Tx.Commit();
            }
        }

        /// <summary>
        /// Check if the region has no straight edges and exactly one circular edge
        /// </summary>
        /// <param name="reg"></param>
        /// <returns></returns>
        internal static bool IsRegionCircular(Region reg)
        {
            // A disc has one circular edge and gives true. An annulus has two and gives false, and
            // a half-disc fails at its straight edge. Edges that are neither lines nor circular
            // arcs neither count nor reject.
            Autodesk.AutoCAD.BoundaryRepresentation.Brep brep = new Autodesk.AutoCAD.BoundaryRepresentation.Brep(reg);
            int c = 0;
            using (var edgeEnum = brep.Edges.GetEnumerator())
            {
                while (edgeEnum.MoveNext())
                {
                    var cur = (edgeEnum.Current.Curve as ExternalCurve3d);
                    if (cur.IsLineSegment || cur.IsLine)
                    {
                        return false;
                    }
                    else if (cur.IsCircularArc)
                    {
                        c += 1;
                    }
                }
            }
            if (c == 1)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Extension method returning the smallest distance from the point to the polyline's
        /// straight segments, or double.MaxValue when there are none, as with an open one-vertex
        /// polyline.
        /// </summary>
        internal static double GetDistanceToPl(this Point3d vertex, Polyline pl)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            double res = double.MaxValue;
            var sprClosed = pl.Closed;
            for (int i = 0; i < (sprClosed ? pl.NumberOfVertices : pl.NumberOfVertices - 1); i++)
            {
                // The first non-line segment throws even if earlier segments were measured, so no
                // partial result is returned.
                if (pl.GetSegmentType(i) != SegmentType.Line)
                {
                    throw new NotImplementedException("Not implemented for curved polylines yet");
                }
                var line = pl.GetLineSegmentAt(i);

                var closestPt = line.GetClosestPointTo(vertex).Point;
                double tempres = closestPt.DistanceTo(vertex);
                if (res >= tempres)
                {
                    res = tempres;
                    continue;
                }
            }
            return res;
        }
    }
}

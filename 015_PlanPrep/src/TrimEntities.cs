/*
 * Cuts the given curves at the points where a cutting line crosses them and keeps the longest
 * piece of each. Block references are exploded into their owner first, and each resulting curve is
 * trimmed the same way. Other entities are left alone. Everything runs in one transaction opened
 * on the cutting line's database.
 */
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace PlanPrep
{
    /// <summary>
    /// Trims the lines and polylines that the cutting line crosses: of the pieces between the crossings
    /// the longest stays and the rest goes. A crossed block reference is first replaced by the entities
    /// it is drawn with, and those are trimmed the same way.
    /// </summary>
    public class TrimEntities
    {
        public TrimEntities(Line cuttingLine, ObjectIdCollection ids)
        {
            Database db = cuttingLine.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in ids)
                {
                    // The cutting line may be among the ids, and this check stops it from being
                    // trimmed against itself.
                    if (id == cuttingLine.ObjectId)
                    {
                        continue;
                    }
                    Entity ent = (Entity)tr.GetObject(id, OpenMode.ForWrite);
                    BlockTableRecord owner = (BlockTableRecord)tr.GetObject(ent.OwnerId, OpenMode.ForWrite);
                    if (ent is BlockReference blockReference)
                    {
                        DBObjectCollection parts = new DBObjectCollection();
                        blockReference.Explode(parts);
                        foreach (Entity part in parts)
                        {
                            owner.AppendEntity(part);
                            tr.AddNewlyCreatedDBObject(part, true);
                            // Parts that are not curves, nested block references among them, stay
                            // in the drawing untrimmed.
                            if (part is Curve curve)
                            {
                                Trim(tr, owner, cuttingLine, curve);
                            }
                        }
                        // The reference is erased only after its parts have been added to the
                        // owner.
                        blockReference.Erase();
                    }
                    else if (ent is Curve curve)
                    {
                        Trim(tr, owner, cuttingLine, curve);
                    }
                }
                tr.Commit();
            }
        }

        private static void Trim(Transaction tr, BlockTableRecord owner, Line cuttingLine, Curve curve)
        {
            Point3dCollection crossings = new Point3dCollection();
            // OnBothOperands counts only the crossings that lie within both the curve and the line
            // segment.
            curve.IntersectWith(cuttingLine, Intersect.OnBothOperands, crossings, IntPtr.Zero, IntPtr.Zero);
            if (crossings.Count == 0)
            {
                return;
            }
            DBObjectCollection pieces = curve.GetSplitCurves(crossings);
            // With fewer than two pieces there is nothing to drop, so the curve stays as it is.
            if (pieces.Count < 2)
            {
                return;
            }
            Curve longest = pieces.Cast<Curve>().OrderByDescending(piece => piece.GetDistanceAtParameter(piece.EndParam)).First();
            longest.SetPropertiesFrom(curve);
            owner.AppendEntity(longest);
            tr.AddNewlyCreatedDBObject(longest, true);
            curve.Erase();
        }
    }
}

/*
 * Covers a room with copies of a sample tile and returns the centroid of each copy placed.
 * Starting from the given tile, it shifts copies by the tile's two edge vectors in both
 * directions. It keeps the copies that touch or lie inside the boundary and are not at a position
 * already used, then queues them to spread the same way. Each kept copy is subtracted from a
 * region of the room, and the spread stops when the queue empties or that region has no area left.
 * All copies are then erased and only the centroid list is returned.
 */
using NSVLibUtils;
using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace Design_Assistant
{
    public static class TileCenterFinder
    {
        /// <summary>
        /// Shared with DrawNeighburs and cleared at the start of each call, so a returned
        /// collection is emptied by the next call.
        /// </summary>
        static Point3dCollection _tilesPoints = new Point3dCollection();
        /// <summary>
        /// The part of the room not yet covered; DrawNeighburs subtracts each placed tile from it.
        /// </summary>
        static Region _room;
        public static Point3dCollection FindTilesCenter(Polyline tile, Polyline boundary)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            var db = doc.Database;
            _tilesPoints.Clear();
            using (var tr = db.TransactionManager.StartTransaction())
            {
                BlockTableRecord bt = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                _room = boundary.ToRegion();

                ObjectIdCollection detectedTiles = new ObjectIdCollection();
                ObjectIdCollection processed = new ObjectIdCollection();
                detectedTiles.Add(tile.ObjectId);

                // For a tile with vertices (0,0), (600,0), (600,600), the four offsets are
                // (-600,0), (600,0), (0,600) and (0,-600): left, right, up and down.
                do
                {
                    Point3d p = tile.GetPoint3dAt(1);
                    var t = DrawNeighburs(p.GetVectorTo(tile.GetPoint3dAt(0)), tile, tr, bt, boundary, processed);
                    if (t != ObjectId.Null)
                    {
                        detectedTiles.Add(t);
                        if (!processed.Contains(t))
                            processed.Add(t);
                    }

                    p = tile.GetPoint3dAt(0);
                    t = DrawNeighburs(p.GetVectorTo(tile.GetPoint3dAt(1)), tile, tr, bt, boundary, processed);
                    if (t != ObjectId.Null)
                    {
                        detectedTiles.Add(t);
                        if (!processed.Contains(t))
                            processed.Add(t);
                    }

                    p = tile.GetPoint3dAt(1);
                    t = DrawNeighburs(p.GetVectorTo(tile.GetPoint3dAt(2)), tile, tr, bt, boundary, processed);
                    if (t != ObjectId.Null)
                    {
                        detectedTiles.Add(t);
                        if (!processed.Contains(t))
                            processed.Add(t);
                    }

                    p = tile.GetPoint3dAt(2);
                    t = DrawNeighburs(p.GetVectorTo(tile.GetPoint3dAt(1)), tile, tr, bt, boundary, processed);
                    if (t != ObjectId.Null)
                    {
                        detectedTiles.Add(t);
                        if (!processed.Contains(t))
                            processed.Add(t);
                    }

                    // detectedTiles works as a queue: the current tile is dropped and the first
                    // remaining one is expanded next.
                    detectedTiles.Remove(tile.ObjectId);
                    if (detectedTiles.Count == 0)
                        break;
                    tile = tr.GetObject(detectedTiles[0], OpenMode.ForRead) as Polyline;
                } while (_room.Area > 0);

                foreach (ObjectId o in detectedTiles)
                {
                    Polyline? pLine = tr.GetObject(o, OpenMode.ForWrite) as Polyline;
                    pLine?.Erase();
                }

                // Ids are opened with erased objects allowed, because some were already erased
                // through detectedTiles. The seed tile is in neither collection and stays in the
                // drawing.
                foreach (ObjectId o in processed)
                {
                    Polyline? pLine = tr.GetObject(o, OpenMode.ForWrite, true) as Polyline;
                    if (pLine!.IsErased == false)
                    {
                        pLine.Erase();
                    }
                }
                tr.Commit();
            }

            return _tilesPoints;
        }

        /// <summary>
        /// Returns the new tile's id, or ObjectId.Null when the shifted copy falls outside the
        /// boundary or sits where a processed tile already is. Only a kept copy is appended.
        /// </summary>
        static ObjectId DrawNeighburs(Vector3d vecotr, Polyline tile, Transaction tr, BlockTableRecord md, Polyline boundary, ObjectIdCollection processed)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            var db = doc.Database;

            Polyline pl = tile.Clone() as Polyline;
            pl.TransformBy(Matrix3d.Displacement(vecotr));

            if (IsInBound(pl, boundary))
            {
                if (IsProcessed(pl, processed))
                    return ObjectId.Null;

                var o = md.AppendEntity(pl);
                tr.AddNewlyCreatedDBObject(pl, true);
                Region r = pl.ToRegion();
                _tilesPoints.Add(r.Centroid());
                _room.BooleanOperation(BooleanOperationType.BoolSubtract, r);
                r.Dispose();
                return o;
            }

            return ObjectId.Null;
        }

        /// <summary>
        /// A tile counts as inside when its outline crosses the boundary or its first vertex lies
        /// within it, so tiles cut by the walls are kept too.
        /// </summary>
        static bool IsInBound(Polyline pl, Polyline boundary)
        {
            Point3dCollection p = new Point3dCollection();
            pl.IntersectWith(boundary, Intersect.OnBothOperands, p, IntPtr.Zero, IntPtr.Zero);
            if (p.Count > 0 || Check.IsPointInside(boundary, pl.GetPoint3dAt(0)))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Positions are compared by first vertex only. The lookup uses the top transaction, so it
        /// must run inside FindTilesCenter's transaction.
        /// </summary>
        static bool IsProcessed(Polyline mainPl, ObjectIdCollection processed)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            var db = doc.Database;
            var tr = db.TransactionManager.TopTransaction;

            foreach (ObjectId id in processed)
            {
                Polyline pl = tr.GetObject(id, OpenMode.ForRead) as Polyline;
                if (pl.GetPoint3dAt(0) == mainPl.GetPoint3dAt(0))
                    return true;
            }

            return false;
        }
    }
}

/*
 * Static helpers for polyline geometry, block lookup and entity visibility, all working against
 * the active document. Two methods measure from a point to the straight segments of a polyline,
 * one returning the nearest point and the other the distance. Block names are mapped to an
 * intermediate variant by text substitution and then looked up through BlockDefs, either from a
 * name or from an opened record's name.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using NSVLibUtils;

using System;
using System.Collections.Generic;
using System.Linq;

using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Exception = Autodesk.AutoCAD.Runtime.Exception;
using InvalidOperationException = System.InvalidOperationException;

namespace GardaVik.Objects
{
	internal static class LocalUtils
	{
		/// <summary>
		/// Walks every segment, including the closing one of a closed polyline, and keeps the
		/// closest foot point. The start value lies MAXVALUE off on each axis, so if nothing is
		/// nearer, or there are no segments, that offset point is returned.
		/// </summary>
		public static Point3d FindReflectionOnPolyline(Point3d pt, Polyline pl, double MAXVALUE = 100000)
		{
			var res = pt + new Vector3d(MAXVALUE, MAXVALUE, MAXVALUE);
			var count = pl.Closed ? pl.NumberOfVertices : pl.NumberOfVertices - 1;
			for (int i = 0; i < count; i++)
			{
				var segm = pl.GetLineSegmentAt(i);
				var ptTest = segm.GetClosestPointTo(pt).Point;
				if (ptTest.DistanceTo(pt) < res.DistanceTo(pt))
				{
					res = ptTest;
				}
			}
			return res;
		}

		internal static ObjectId GetIntermidiateBlock(string blkName)
		{
			var doc = Application.DocumentManager.MdiActiveDocument;
			var db = doc.Database;
			bool foundsInTbl = BlockDefs.TryGetBlock(Objects.LocalUtils.GetIntermiateName(blkName), out ObjectId intermidiateBlk);
			if (!foundsInTbl)
			{
				return ObjectId.Null;
			}
			return intermidiateBlk;
		}

		internal static ObjectId GetIntermidiateBlock(ObjectId blkRefID)
		{
			ObjectId newBlkId;
			using (var tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
			{
				var blkRef = tr.GetObject(blkRefID, OpenMode.ForWrite) as BlockTableRecord;

				newBlkId = GetIntermidiateBlock(blkRef.Name);
				tr.Commit();
			}

			return newBlkId;
		}

		/// <summary>
		/// The first of "high" or "ordinary" found is replaced everywhere, with "high" checked
		/// first; e.g. "Beam_high" gives "Beam_Intermediate". A name containing neither returns an
		/// empty string.
		/// </summary>
		internal static string GetIntermiateName(string ordinaryName)
		{
			if (ordinaryName.Contains("high"))
				ordinaryName = ordinaryName.Replace("high", "Intermediate");
			else if (ordinaryName.Contains("ordinary"))
				ordinaryName = ordinaryName.Replace("ordinary", "Intermediate");
			else
				return "";
			return ordinaryName;
		}

		internal static void ToggleEntitesVisibilityState(IEnumerable<Entity> entities, bool visible)
		{
			using (Transaction t = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
			{
				foreach (var ent in entities)
				{
					if (ent.Database == null) { return; }
					if (t.GetObject(ent.ObjectId, OpenMode.ForWrite) is Entity ent2write)
					{
						ent2write.Visible = visible;
					}
				}
				t.Commit();
			}
		}

		/// <summary>
		/// Takes the minimum over all straight segments, the closing one included when the polyline
		/// is closed; e.g. point (0,5) against a segment from (0,0) to (10,0) gives 5. Any arc
		/// segment throws, and with fewer than two vertices double.MaxValue is returned.
		/// </summary>
		internal static double GetDistanceToPl(this Point3d vertex, Polyline pl)
		{
			var db = Application.DocumentManager.MdiActiveDocument.Database;
			double minDist = double.MaxValue;
			int vertexCount = pl.Closed ? pl.NumberOfVertices : pl.NumberOfVertices - 1;
			for (int i = 0; i < vertexCount; i++)
			{
				if (pl.GetSegmentType(i) != SegmentType.Line)
				{
					throw new NotImplementedException("Not implemented for curved polylines yet");
				}
				var seg = pl.GetLineSegmentAt(i);
				var point2PlLs = seg.GetClosestPointTo(vertex);
				Point3d ipToPoint = point2PlLs.Point;
				var dist2Point = ipToPoint.DistanceTo(vertex);
				if (minDist >= dist2Point)
				{
					minDist = (double)dist2Point;
				}
			}
			return minDist;
		}
	}
}

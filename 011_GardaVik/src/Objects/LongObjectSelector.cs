/*
 * Asks the user to select lines and two-vertex lightweight polylines, and turns each into a new
 * two-vertex Polyline built from its end points. The returned polylines exist in memory only; the
 * selected entities are just read inside an open-close transaction.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;

using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;

using Autodesk.AutoCAD.Geometry;
using System.Linq;
using System.Collections;

namespace GardaVik.Objects
{
	internal class LongObjectSelector
	{
		public LongObjectSelector(PelnoFen.Enums.BRAVOTRAObjects.ObjectType objType)
		{
			_objType = objType;
		}

		internal IEnumerable<Polyline> SelectObjects()
		{
			var ed = Application.DocumentManager.MdiActiveDocument.Editor;
			using (var t = ed.Document.Database.TransactionManager.StartOpenCloseTransaction())
			{
				// The filter accepts only lines and lightweight polylines, and rejects anything on
				// the BRAVOTRAWall layer.
				SelectionFilter filter = new(
					[
						new TypedValue((int)DxfCode.Operator, "<and"),
						new TypedValue((int)DxfCode.Start, "LINE,LWPOLYLINE"),
						new TypedValue((int)DxfCode.Operator, "<not"),
						new TypedValue((int)DxfCode.LayerName, "BRAVOTRAWall"),
						new TypedValue((int)DxfCode.Operator, "not>"),
						new TypedValue((int)DxfCode.Operator, "and>")
					]
					);
				PromptSelectionOptions pSelOp = new()
				{
					AllowDuplicates = false,
					RejectObjectsOnLockedLayers = false,
					MessageForAdding = "\nSelect object as line/polyline:",
					MessageForRemoval = "\nRemove object from list:",
				};
				PromptSelectionResult pSelRes = ed.GetSelection(pSelOp, filter);
				if (pSelRes.Status != PromptStatus.OK)
				{
					ed.WriteMessage("\nCant create object from selected Line/Polyline!");
					// A cancelled or empty selection returns null rather than an empty list.
					return null;
				}
				List<Polyline> pLines = [];
				foreach (var id in pSelRes.Value.GetObjectIds())
				{
					var ent = t.GetObject(id, OpenMode.ForRead) as Entity;
					Point2d p1 = new(), p2 = new();
					if (ent is Polyline pl)
					{
						// Polylines with any other vertex count are reported and skipped, so they
						// add nothing to the result.
						if (pl.NumberOfVertices == 2)
						{
							p1 = pl.StartPoint.Convert2d();
							p2 = pl.EndPoint.Convert2d();
						}
						else
						{
							ed.WriteMessage("\nobject polyline must have only two vertices!");
							continue;
						}
					}
					else if (ent is Line line)
					{
						p1 = line.StartPoint.Convert2d();
						p2 = line.EndPoint.Convert2d();
					}
					// Each result carries only the end points converted to 2D, with zero bulge and
					// width; no other property of the source entity is carried over.
					var tempPl = new Polyline();
					tempPl.AddVertexAt(0, p1, 0, 0, 0);
					tempPl.AddVertexAt(1, p2, 0, 0, 0);
					pLines.Add(tempPl);
				}

				t.Commit();
				// Null is also returned when every selected polyline was skipped.
				if (pLines.Count == 0) { return null; }
				return pLines;
			}
		}
		private PelnoFen.Enums.BRAVOTRAObjects.ObjectType _objType;
	}
}

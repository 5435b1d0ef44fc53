/*
 * Lets the user draw a wall polyline in one of three ways: interactively from a picked first
 * point, as an axis-aligned rectangle from two corners, or through a free unaligned drag.
 * Successful walls are added to the drawing and a clone is handed back, while cancelled prompts
 * give null. ShowForm tells the caller whether the prompt ended on the form keyword, and it is
 * reset at the start of each call.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

using Gile.AutoCAD.R20.Geometry;

using TalsaNix;

using NSVLibUtils;

using PelnoFen.Enums;

using System;

using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace GardaVik.WallSoffit
{
	public class WallDefiner
	{
		private readonly Autodesk.AutoCAD.ApplicationServices.Document _doc;
		private readonly Unit _unit;
		private readonly bool enableShowForm;
		public bool ShowForm { get; protected set; }
		public WallDefiner(Unit unit, bool enableShowForm = false)
		{
			_unit = unit;
			_doc = Application.DocumentManager.MdiActiveDocument;
			this.enableShowForm = enableShowForm;
		}
		/// <summary>
		/// Return created wall type of polyline from single point
		/// </summary>
		/// <exception cref="System.Exception"></exception>
		public Polyline DefineAlignedWall(bool mustClose = true)
		{
			ShowForm = false;
			var db = _doc.Database;

			Polyline wallPl = new();

			PromptPointOptions pPNO = new("\nSetect wall first corner or use")
			{
			};
			// The form keyword is offered only when the constructor enabled it.
			if (enableShowForm)
			{
				pPNO.Keywords.Add("Show form");
			}
			pPNO.Keywords.Add("Rectangle");

			pPNO.AppendKeywordsToMessage = true;

			PromptPointResult pPtRes = _doc.Editor.GetPoint(pPNO);
			if (pPtRes.Status == PromptStatus.OK)
			{
				try
				{
					CreateAlignedWall drag = new(_unit, mustClose);
					drag.FixStartPoint(pPtRes.Value);
					var plNotCasted = drag.Move();

					// A null result or a single vertex counts as failure. The
					// OperationCanceledException is caught below and rethrown as a plain
					// System.Exception with a prefixed message, so callers see that type for
					// cancellations too.
					if (plNotCasted == null || plNotCasted.NumberOfVertices == 1)
					{
						throw new OperationCanceledException("Failed in creating walls");
					}
					wallPl = plNotCasted;

					ObjectsUtils.DrawObjects(db, wallPl.Clone() as Polyline);
				}
				catch (System.Exception ex)
				{
					throw new System.Exception("Error occured " + ex.Message);
				}
			}
			else if (pPtRes.Status == PromptStatus.Keyword)
			{
				if (pPtRes.StringResult == "Rectangle")
				{
					// Any answer other than a picked first corner ends without drawing.
					var ppr = _doc.Editor.GetPoint(pPNO);
					if (ppr.Status != PromptStatus.OK)
					{
						return null;
					}
					PromptCornerOptions pco = new("\nSelect second corner", ppr.Value)
					{
						UseDashedLine = true,
					};
					var res = _doc.Editor.GetCorner(pco);
					if (res.Status != PromptStatus.OK)
					{
						return null;

					}
					var minPt = ppr.Value;
					var maxPt = res.Value;
					// Corners are normalised to lower-left and upper-right. For example, picks
					// (10,5) and (2,8) give p1 (2,5) and p2 (10,8), so the vertices run (2,5),
					// (10,5), (10,8), (2,8) counterclockwise.
					var p1 = new Point2d(minPt.X < maxPt.X ? minPt.X : maxPt.X, minPt.Y < maxPt.Y ? minPt.Y : maxPt.Y);
					var p2 = new Point2d(minPt.X > maxPt.X ? minPt.X : maxPt.X, minPt.Y > maxPt.Y ? minPt.Y : maxPt.Y);
					wallPl.SetDatabaseDefaults();
					wallPl.AddVertexAt(0, p1, 0, 0, 0);
					wallPl.AddVertexAt(1, new Point2d(p2.X, p1.Y), 0, 0, 0);
					wallPl.AddVertexAt(2, p2, 0, 0, 0);
					wallPl.AddVertexAt(3, new Point2d(p1.X, p2.Y), 0, 0, 0);
					wallPl.Closed = true;
					// The wall goes on the BRAVOTRAWall layer, which the filter in
					// LongObjectSelector excludes from selection.
					wallPl.Layer = BRAVOTRALayers.BRAVOTRAWall.ToString();
					wallPl.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByLayer, 256);
					wallPl.LineWeight = LineWeight.ByLayer;
					using (Transaction t = db.TransactionManager.StartTransaction())
					{
						BlockTableRecord btr = t.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
						// A clone is appended so that wallPl stays out of the database and can be
						// cloned again for the return value.
						var cloned = wallPl.Clone() as Polyline;
						btr.AppendEntity(cloned);
						t.AddNewlyCreatedDBObject(cloned, true);
						t.Commit();
					}

				}
				else if (pPtRes.StringResult == "Show")
				{
					// The "Show" result sets ShowForm and returns null without drawing anything.
					ShowForm = true;
					return null;
				}
				else
				{
					return null;
				}

			}
			else if (pPtRes.Status == PromptStatus.Cancel)
			{
				return null;
			}
			// Statuses other than OK, Keyword and Cancel reach here with the polyline still empty,
			// and a clone of that empty polyline is returned.
			return wallPl.Clone() as Polyline;
		}

		/// <summary>
		/// Uses the same failure handling as the point-picked path, but CreateUnAlignedWall takes
		/// all input itself, with no first-point prompt or keywords.
		/// </summary>
		public Polyline DefineUnAlignedWall(bool mustClose = true)
		{
			ShowForm = false;
			Polyline wallPl;
			try
			{
				var db = _doc.Database;

				var plNotCasted = new CreateUnAlignedWall(_unit, mustClose).Move();
				if (plNotCasted == null || plNotCasted.NumberOfVertices == 1)
				{
					throw new OperationCanceledException("Failed in creating walls");
				}
				wallPl = plNotCasted;

				ObjectsUtils.DrawObjects(db, wallPl.Clone() as Polyline);
			}
			catch (System.Exception ex)
			{
				throw new System.Exception("Error occured " + ex.Message);
			}
			return wallPl.Clone() as Polyline;
		}
	}
}

/*
 * Builds a soffit inside a closed wall polyline, checks its shape against the wall, draws it, and
 * passes it with the wall to BuildSingleSoffitStructure. An open wall is reported at construction
 * and leaves the wall unset, which makes DefineAlignedSoffit return null.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using TalsaNix;

using NSVLibUtils;

using PelnoFen.Enums;

using System;

using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace GardaVik.WallSoffit
{
	public class SoffitDefiner
	{
		private readonly Autodesk.AutoCAD.ApplicationServices.Document _doc;
		private readonly Unit _unit;
		private readonly Polyline _wallPl;

		public SoffitDefiner(Unit unit, Polyline wallPl)
		{
			_doc = Application.DocumentManager.MdiActiveDocument;
			_unit = unit;
			if (!wallPl.Closed)
			{
				_doc.Editor.WriteMessage("Wall shall be closed");
				return;
			}

			_wallPl = wallPl;
		}
		public Polyline DefineAlignedSoffit()
		{
			if (_wallPl == null)
			{
				_doc.Editor.WriteMessage("\nWall shall be closed");
				return null;
			}
			var soffitPl = new CreateAlignedSoffit(_unit, _wallPl).Move();
			if (!IsValidSoffit(soffitPl))
			{
				_doc.Editor.WriteMessage("\nCreated soffit is not valid!");
				return null;
			}
			ObjectsUtils.DrawObjects(_doc.Database, soffitPl);
			BuildSingleSoffitStructure.ChooseStructure(_doc, soffitPl, _wallPl);
			return soffitPl.Clone() as Polyline;
		}
		/// <summary>
		/// A closed soffit passes at once. An open one must cross the wall at exactly two points
		/// and start and end on it, e.g. a line spanning from one wall edge to the opposite edge.
		/// </summary>
		private bool IsValidSoffit(Polyline pl)
		{
			if (pl == null || pl.NumberOfVertices <= 1)
			{
				return false;
			}

			if (pl.Closed) { return true; }
			Point3dCollection coll = [];
			pl.IntersectWith(_wallPl, Intersect.OnBothOperands, coll, 0, 0);
			if (coll.Count != 2) { return false; }
			if (!Check.IsPointOnPolyline(_wallPl, pl.GetPoint3dAt(0))) { return false; }
			if (!Check.IsPointOnPolyline(_wallPl, pl.GetPoint3dAt(pl.NumberOfVertices - 1))) { return false; }
			return true;
		}
	}
}

/*
 * Defines objects from the current soffit and wall structures, then fills the shared NSV object
 * collection. Cloned soffit and wall polylines go to ObjectsDefiner along with InputData.Unit.
 * CreateObjects runs on them before Populate is called.
 */
#nullable disable
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using GardaVik.Objects;
using System.Collections.Generic;
using System.Linq;

namespace Design_Assistant.Pendent
{
  internal class ObjectCreator
  {
    internal static void CreateObjects()
    {
      Editor editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
      IEnumerable<SoffitStructure> soffitStructutes = Structures.SoffitStructutes;
      IEnumerable<Polyline> source = soffitStructutes.Select<SoffitStructure, Polyline>((soffit) => soffit.CompletePolyline);
      // ObjectsDefiner receives clones rather than the structures' own soffit polylines.
      List<Polyline> soffitStructuresPolylines = source.ToList<Polyline>().ConvertAll<Polyline>((pl) => pl.Clone() as Polyline);
      ObjectsDefiner objectsDefiner = new ObjectsDefiner(InputData.Unit, Structures.Wall.Polyline.Clone() as Polyline, soffitStructuresPolylines);
      objectsDefiner.CreateObjects();
      NSVObjects.NSVObjectCollection.GetInstance().Populate();
    }
  }
}

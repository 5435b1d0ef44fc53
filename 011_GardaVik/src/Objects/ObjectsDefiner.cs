/*
 * Entry points that put a room wall and its soffit polylines into the shared Structures state,
 * then open ObjectCreatorForm as a modal dialog. The wall comes from the caller, from
 * RoomWallsFinder at a given or user-picked point, or is cleared, in which case the form gets
 * false instead of true. The constructors also set the shared InputData.Unit.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using PelnoFen;
using PelnoFen.Enums;
using NSVLibUtils;
using StandardUtils.NSVObjects;
using System.Collections.Generic;

namespace GardaVik.Objects
{
    public class ObjectsDefiner
    {
        private bool _wallSet;
        private Enums.Unit _unit;
        public ObjectsDefiner(Enums.Unit unit)
        {
            InputData.Unit = unit;
            _unit = unit;
            _wallSet = false;
        }

        /// <summary>
        /// Storing the wall here sets _wallSet, which makes the parameterless CreateObjects skip
        /// the room prompt.
        /// </summary>
        public ObjectsDefiner(Enums.Unit unit, Polyline wall, List<Polyline> soffitStructures)
        {
            InputData.Unit = unit;
            _unit = unit;
            Structures.Wall = wall;
            // ConvertAll with an identity lambda gives a new list of the same Polyline objects, so
            // later adds or removes on the caller's list don't reach Structures.
            Structures.SoffitStructutes = soffitStructures.ConvertAll<Polyline>(item => { return item; });
            _wallSet = true;
        }

        public void CreateObjects(Polyline wall, List<Polyline> soffitStructures)
        {
            Structures.Wall = wall;
            Structures.SoffitStructutes = soffitStructures;
            new ObjectCreatorForm(_unit, true).ShowDialog();
        }
        public void CreateObjects(Point3d? point)
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            if (!point.HasValue)
            {
                var ppr = doc.Editor.GetPoint("select a point inside a room");
                if (ppr.Status != PromptStatus.OK)    
                    return;
                point = ppr.Value;
            }
            // Find fills Structures.Wall and Structures.SoffitStructutes itself, or throws when
            // the point lies in no closed polyline.
            var pl = RoomWallsFinder.Find(point.Value);
            new ObjectCreatorForm(_unit, true).ShowDialog();
        }

        public void CreateObjects(Polyline wallPl)
        {
            Structures.Wall = wallPl;
            // Empty when the crossing selection finds no soffit polylines.
            Structures.SoffitStructutes = RoomWallsFinder.GetSoffitsWithinWallPolyline(Structures.Wall);
            new ObjectCreatorForm(_unit, true).ShowDialog();
        }

        public void CreateObjects()
        {
            if(!_wallSet)
            {
                var doc = Application.DocumentManager.MdiActiveDocument;
                var ppr = doc.Editor.GetPoint("select a point inside a room");
                if (ppr.Status != PromptStatus.OK)
                    return;
                var wall = RoomWallsFinder.Find(ppr.Value);
            } 
            new ObjectCreatorForm(_unit, true).ShowDialog();
        }

        public void CreateObjectsWithoutWall()
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            // Cleared so no wall or soffits left by an earlier call remain in the shared state.
            Structures.Wall = null;
            Structures.SoffitStructutes = null;
            new ObjectCreatorForm(_unit, false).ShowDialog();
        }
    }
}

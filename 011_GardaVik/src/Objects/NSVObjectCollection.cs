/*
 * Keeps one shared list of obstacles read back from the drawing. Populate runs from the
 * constructor and rebuilds the list from hidden circles and lightweight polylines on the Objects
 * layer. Each needs a type in NSV_XDATA_3 and must lie inside Structures.Wall, and each gets a
 * Zone under the Iranian21 edition of Standard082. KillInstance drops the shared instance, so the
 * next GetInstance reads the drawing again.
 */
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Linq;
using PelnoFen.Enums;
using PelnoFen.Enums.BRAVOTRAObjects;
using StandardUtils.NSVObjects;
using Autodesk.AutoCAD.EditorInput;

namespace GardaVik.Objects
{
    public class NSVObjectCollection
    {
        protected static NSVObjectCollection _instacne;

        /// <summary>
        /// Returns an array snapshot, so callers cannot change the internal list through it.
        /// </summary>
        public IEnumerable<INSVObject> TotalNSVObjects => NSVObjectsInternal.ToArray();

        protected List<INSVObject> NSVObjectsInternal { get; set; }

        private NSVObjectCollection()
        {
            NSVObjectsInternal = new List<INSVObject>();
            Populate();
        }


        public void Populate()
        {
            var db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            // The list is replaced before the wall check, so with no wall defined the collection
            // ends up empty.
            NSVObjectsInternal = new List<INSVObject>();

            if (Structures.Wall == null)
                return;

            using (var trans = db.TransactionManager.StartTransaction())
            {
                var allEntities = GetAllEntities();
                foreach (var entity in allEntities)
                {

                    // One obstacle without a parseable type aborts population with an exception;
                    // the transaction is committed first and the partly filled list is kept.
                    if (!Enum.TryParse(XDataUtil.ReadXData(trans, entity.ObjectId, PelnoFen.Enums.NSVRegAppNames.NSV_XDATA_3.ToString(), "type"), out ObjectType objType))
                    {
                        trans.Commit();
                        throw new Exception("Object Type not set right!");
                    }

                    Zone zone;
                    Point3d position;

                    if (entity is Polyline)
                    {
                        var plObs = entity as Polyline;
                        position = plObs.Centroid();
                        // Obstacles whose centroid falls outside the wall are skipped.
                        if (!Check.IsPointInside(Structures.Wall, position))
                            continue;

                        zone = new Zone(InputData.Unit, objType, plObs, StandardEdition.Iranian21, StandardName.Standard082);

                        
                    }
                    else
                    {
                        // The selection filter admits only circles and lightweight polylines, so
                        // anything not a Polyline is a Circle here.
                        var circleObs = entity as Circle;
                        position = circleObs.Center;
                        if (!Check.IsPointInside(Structures.Wall, position))
                            continue;

                        zone = new Zone(InputData.Unit, objType, circleObs, StandardEdition.Iranian21, StandardName.Standard082);
                    }

                    var nsvObj = new NSVObject(position, zone, objType, StandardEdition.Iranian21, StandardName.Standard082);

                    // An obstacle whose restricted region matches one already kept is dropped, so
                    // the first one read wins.
                    if (Contains(nsvObj))
                        continue;

                    NSVObjectsInternal.Add(nsvObj);
                }
                trans.Commit();
            }
        }

        /// <summary>
        /// Returns only invisible entities on the Objects layer, or an empty list when the
        /// selection finds nothing.
        /// </summary>
        private static IEnumerable<Entity> GetAllEntities()
        {
            var entities = new List<Entity>();

            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            var db = doc.Database;

            var tvs = new TypedValue[2];
            tvs[0] = new TypedValue((int)DxfCode.Start, "CIRCLE,LWPOLYLINE");
            tvs[1] = new TypedValue((int)DxfCode.LayerName, PelnoFen.Enums.NSVLayers.Objects.ToString());
            SelectionFilter filter = new SelectionFilter(tvs);
            
            var psr = ed.SelectAll(filter);
            if (psr.Status != PromptStatus.OK)
                return entities;

            using (var trans = db.TransactionManager.StartTransaction())
            {
                foreach (var idToDelete in psr.Value.GetObjectIds())
                {
                    var ent = trans.GetObject(idToDelete, OpenMode.ForWrite) as Entity;
                    if (ent.Visible == false)
                        entities.Add(ent);
                }
                trans.Commit();
            }

            return entities;
        }

        public static NSVObjectCollection GetInstance()
        {
            if (_instacne == null)
            {
                _instacne = new NSVObjectCollection();
            }

            return _instacne;
        }

        /// <summary>
        /// Linear scan comparing only restricted regions through RegionUtils.AreTheSame; type and
        /// position are not compared.
        /// </summary>
        public bool Contains(INSVObject nsvObject)
        {
            foreach (var item in NSVObjectsInternal)
            {
                if (RegionUtils.AreTheSame(item.Zone.RestrictedRegion, nsvObject.Zone.RestrictedRegion))
                    return true;
            }
            return false;
        }

        public void KillInstance()
        {
            _instacne = null;
        }
    }
}

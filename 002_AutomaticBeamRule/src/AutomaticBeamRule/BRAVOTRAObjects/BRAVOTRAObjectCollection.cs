/*
 * Builds and caches one list of obstruction objects read from the active drawing. GetInstance
 * creates the shared instance on first use. Its constructor calls Populate, which asks
 * GetAllEntities for circles and lightweight polylines on the obstructions layer, reads each one's
 * type from its XData and wraps the kept ones in NSVObject instances with a Zone. Contains stops a
 * matching region from being stored twice, and TotalBRAVOTRAObjects hands out an array copy of the
 * list. KillInstance drops the shared instance, so the next GetInstance call rebuilds it from the
 * drawing.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;
using GardaVik.Objects;
using System;
using System.Collections.Generic;
using System.Linq;

namespace AutomaticBeamRule.BRAVOTRAObjects
{
    internal class BRAVOTRAObjectCollection
    {
        /// <summary>
        /// Shared instance: null until the first GetInstance call, and null again after
        /// KillInstance.
        /// </summary>
        protected static BRAVOTRAObjectCollection _instacne;
        public IEnumerable<INSVObject> TotalBRAVOTRAObjects
        {
            get
            {
                // ToArray copies the list, so callers cannot add or remove stored objects through
                // this property.
                return BRAVOTRAObjectsInternal.ToArray();
            }
        }

        protected List<INSVObject> BRAVOTRAObjectsInternal { get; set; }
        private BRAVOTRAObjectCollection()
        {
            BRAVOTRAObjectsInternal = new List<INSVObject>();
            Populate();
        }

        public void Populate()
        {
            var _dataBase = Application.DocumentManager.MdiActiveDocument.Database;
            IEnumerable<Entity> entities = GetAllEntities();
            // The list is replaced rather than appended to, so a repeated call rebuilds the
            // collection from the current drawing.
            BRAVOTRAObjectsInternal = new List<INSVObject>();
            using (Transaction tr = _dataBase.TransactionManager.StartTransaction())
            {
                foreach (var closedEntity in entities)
                {
                    var entity = tr.GetObject(closedEntity.ObjectId, OpenMode.ForRead) as Entity;
                    PelnoFen.Enums.BRAVOTRAObjects.ObjectType objectType;
                    // The type comes from the "type" XData entry under the BRAVOTRA application
                    // name. A missing or unparsable value commits the transaction and aborts with
                    // an exception, keeping the objects already added.
                    if (!Enum.TryParse(XDataUtil.ReadXData(tr, entity.ObjectId, PelnoFen.Enums.BRAVOTRARegAppNames.BRAVOTRA.ToString(), "type"), out objectType))
                    {
                        tr.Commit();
                        throw new Exception("Object Type not set right!");
                    }

                    // Rectangular anchors, rectangular ducts, circular anchors, machines and
                    // undefined objects get no zone here; every other parsed type becomes an
                    // object.
                    if (!(objectType == PelnoFen.Enums.BRAVOTRAObjects.ObjectType.RectangularAnchor ||
                        objectType == PelnoFen.Enums.BRAVOTRAObjects.ObjectType.ReactangularDuct ||
                        objectType == PelnoFen.Enums.BRAVOTRAObjects.ObjectType.Undefined ||
                        objectType == PelnoFen.Enums.BRAVOTRAObjects.ObjectType.CircularAnchor ||
                        objectType == PelnoFen.Enums.BRAVOTRAObjects.ObjectType.Machine))
                    {
                        Zone zone;
                        Point3d centerPosition;
                        // The selection filter admits only circles and lightweight polylines, so
                        // anything that is not a Polyline is handled as a Circle.
                        if (entity is Polyline)
                        {
                            // The zone receives a clone, which is a copy outside the database and
                            // separate from the read-opened entity.
                            Polyline plEnitiy = entity.Clone() as Polyline;
                            centerPosition = plEnitiy.Centroid();
                            zone = new Zone(InputData.Unit, objectType, plEnitiy, InputData.StandardEdition, InputData.StandardName);
                        }
                        else
                        {
                            Circle circleEntity = entity.Clone() as Circle;
                            centerPosition = circleEntity.Center;
                            zone = new Zone(InputData.Unit, objectType, circleEntity, InputData.StandardEdition, InputData.StandardName);
                        }

                        NSVObject bravotraObject = new NSVObject(centerPosition, zone, objectType, InputData.StandardEdition, InputData.StandardName, null, null);

                        var _ = bravotraObject.Message;
                        // An object whose restricted region matches a stored one, by AreTheSame,
                        // is dropped.
                        if (!Contains(bravotraObject))
                        {
                            BRAVOTRAObjectsInternal.Add(bravotraObject);
                        }
                    }

                }
                tr.Commit();
            }
        }

        private static IEnumerable<Entity> GetAllEntities()
        {
            List<Entity> toBeReturned = new List<Entity>();
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            Database _database = Application.DocumentManager.MdiActiveDocument.Database;
            // DXF code 0 limits the selection to CIRCLE and LWPOLYLINE entities, and the
            // layer-name code limits it to the obstructions layer.
            SelectionFilter filter = new SelectionFilter(
                  new TypedValue[]
                      {
                            new TypedValue(0, "CIRCLE,LWPOLYLINE"),
                            new TypedValue((int)DxfCode.LayerName, PelnoFen.Enums.BRAVOTRALayers.Obstructions.ToString())
                      });
            PromptSelectionResult psR = ed.SelectAll(filter);
            // When the selection fails or finds nothing, an empty list is returned, and Populate
            // then builds an empty collection.
            if (psR.Status != PromptStatus.OK)
            {
                return toBeReturned;
            }
            using (Transaction tr = _database.TransactionManager.StartTransaction())
            {
                foreach (var item in psR.Value.GetObjectIds())
                {
                    var objectEntity = tr.GetObject(item, OpenMode.ForWrite) as Entity;
                    // Only entities whose Visible flag is false are collected; visible ones on the
                    // layer are skipped.
                    if (!objectEntity.Visible)
                    {
                        toBeReturned.Add(objectEntity);
                    }
                }
            }

            return toBeReturned;
        }

        public static BRAVOTRAObjectCollection GetInstance()
        {
            if(_instacne == null)
            {
                _instacne = new BRAVOTRAObjectCollection();
            }

            return _instacne;
        }

        public bool Contains(INSVObject bravotraObject)
        {
            foreach (var item in BRAVOTRAObjectsInternal)
            {
                if(item.Zone.RestrictedRegion.AreTheSame(bravotraObject.Zone.RestrictedRegion))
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

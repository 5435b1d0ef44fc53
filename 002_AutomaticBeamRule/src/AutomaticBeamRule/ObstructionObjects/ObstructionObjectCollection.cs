/*
 * Keeps one lazily built list of the drawing's obstruction objects and answers queries against it.
 * The first GetInstance call scans the active document once. Later calls return the same list, so
 * entities added afterwards appear only if Populate runs again. GetObjectsInWindows filters that
 * list by whether each object's position falls inside a given polyline.
 */
using AutomaticBeamRule.ObstructionObjects;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

using PelnoFen.Enums;
using NSVLibUtils;
using NSVLibUtils.Welmebex;

using System;
using System.Collections.Generic;
using System.Linq;

using AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using ObjectType = PelnoFen.Enums.BRAVOTRAObjects.ObjectType;

namespace AutomaticBeamRule.ObstructionObjects;

internal class ObstructionObjectCollection
{
    /// <summary>
    /// Set by the first GetInstance call and never cleared here.
    /// </summary>
    private static ObstructionObjectCollection Instance;

    public List<ObstructionObject> AllObjects { get; protected set; }

    /// <summary>
    /// The Where is deferred: the inside test runs when the result is enumerated, against whatever
    /// AllObjects holds at that time.
    /// </summary>
    internal static IEnumerable<ObstructionObject> GetObjectsInWindows(Polyline wallPolyline, Point3d position)
    {
        GetInstance();

        // The objects whose position lies inside the window.
        return GetInstance().AllObjects.Where(item => Check.IsPointInside(wallPolyline, item.Position));


    }

    public static ObstructionObjectCollection GetInstance()
    {
        if (Instance == null)
        {
            Instance = new ObstructionObjectCollection();
            Instance.Populate();
        }
        return Instance;
    }

    /// <summary>
    /// Replaces the list before selecting, so a failed or empty selection leaves it empty rather
    /// than stale.
    /// </summary>
    public void Populate()
    {
        AllObjects = new List<ObstructionObject>();
        Document doc = AcadApp.DocumentManager.MdiActiveDocument;
        Editor ed = doc.Editor;
        Database db = doc.Database;

        // Matches lightweight polylines and circles that lie on the objects layer.
        var filter = new SelectionFilter(new TypedValue[] { new TypedValue((int)DxfCode.Start, "LWPOLYLINE,CIRCLE"), new TypedValue((int)DxfCode.LayerName, NSVLayers.Objects.ToString()) });

        PromptSelectionResult selObjs = ed.SelectAll(filter);

        if (selObjs.Status != PromptStatus.OK)
        {
            return;
        }


        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            foreach (ObjectId item in selObjs.Value.GetObjectIds())
            {
                Entity myEntity = tr.GetObject(item, OpenMode.ForWrite) as Entity;
                // Entities whose type value is missing, or is not an ObjectType name when compared
                // ignoring case, are skipped.
                if (Enum.TryParse(XDataUtil.ReadXData(tr, item, NSVRegAppNames.NSV_XDATA_3.ToString(), "type"), true, out ObjectType Type))
                {

                    switch (Type)
                    {
                        // Entities of these types are never added to the list.
                        case ObjectType.T_ACOUSTIC:
                            break;
                        case ObjectType.T_WINDOW:
                            break;
                        case ObjectType.T_SECONDLAW:
                            break;
                        case ObjectType.T_SKYLIGHTE:

                            break;
                        case ObjectType.T_RELATEDOBJECTS:

                            break;

                        default:
                            // GardaVik's objects (lights, fans, diffusers...) share the layer; they
                            // have no zone creator here, their zones come from NSVObjectCollection.
                            try
                            {
                                // Uses the caller-transaction constructor so all extended-data
                                // reads share tr; a NotSupportedException drops just this entity
                                // and the loop goes on.
                                var obj = new ObstructionObject (tr, Type, myEntity);
                                AllObjects.Add(obj);
                            }
                            catch (NotSupportedException) { }
                            break;
                    }
                    
                }
            }
            tr.Commit();
        }
    }
}

/*
 * Applies one transparency value to hatches across the whole drawing, including hatches inside
 * block definitions reached through references. AssignNewValue selects every HATCH and INSERT. In
 * a single transaction it sends each hatch to SetNewTransparency and each insert to
 * LoopInBlockRefAndChangeValue, which descends through nested references. onlySolids limits the
 * change to hatches with the SOLID pattern.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Linq;

namespace PlanPrep
{
    public static class HatchTransparency
    {
        public static void AssignNewValue(byte transparency, bool onlySolids)
        {
            // DXF code 0 filters by entity type; the comma lets it match either type.
            var sf = new SelectionFilter(new[] { new TypedValue(0, "HATCH,INSERT") });
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var psr = doc.Editor.SelectAll(sf);
            // An empty or failed selection ends the call with no changes.
            if (psr.Status != PromptStatus.OK)
                return;

            ObjectIdCollection objIds = new ObjectIdCollection(psr.Value.GetObjectIds());

            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            using (ProgressMeter pm = new ProgressMeter())
            {
                pm.Start("changing hatch transparencies...");
                pm.SetLimit(objIds.Count);

                foreach (ObjectId hatchOrInsert in objIds)
                {
                    pm.MeterProgress();
                    if(hatchOrInsert.ObjectClass.DxfName == "HATCH")
                    {
                        SetNewTransparency(hatchOrInsert, transparency, tr, onlySolids);  
                    }
                    else if (hatchOrInsert.ObjectClass.DxfName == "INSERT")
                    {
                        // The change is made in the block definition, so every reference to it
                        // shows the new value; a definition reached many times is simply processed
                        // again.
                        LoopInBlockRefAndChangeValue(hatchOrInsert, transparency, tr, onlySolids);
                    }
                }
                tr.Commit();
            }
        }
        static void SetNewTransparency(ObjectId objId, byte trs, Transaction tr, bool onlySolids)
        {
            Hatch hatch = (Hatch)tr.GetObject(objId, OpenMode.ForWrite);
            // The pattern name is compared in upper case, so "solid" also matches; with onlySolids
            // false every hatch is changed.
            if (hatch.PatternName.ToUpper() == "SOLID" || onlySolids == false)
            {
                hatch.Transparency = new Transparency(trs);
            }
        }
        static void LoopInBlockRefAndChangeValue(ObjectId objId, byte transparency, Transaction tr, bool onlySolids)
        {
            if (!(tr.GetObject(objId, OpenMode.ForRead) is BlockReference br))
                return;
            if (br.BlockTableRecord == ObjectId.Null)
                return;

            BlockTableRecord btr = (BlockTableRecord)tr.GetObject(br.BlockTableRecord, OpenMode.ForRead);
            foreach (ObjectId id in btr)
            {
                // The type is read from the id's class, so only hatches that will be changed are
                // opened.
                if (id.ObjectClass.DxfName == "INSERT")
                {
                    LoopInBlockRefAndChangeValue(id, transparency, tr, onlySolids);
                }
                else if (id.ObjectClass.DxfName == "HATCH")
                {
                    SetNewTransparency(id, transparency, tr, onlySolids);
                }
            }
        }
    }
}

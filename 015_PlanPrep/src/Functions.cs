/*
 * Helpers for picking nested entities and walking block references. SelectNestedEntities repeats a
 * nested-entity prompt, collecting each pick's id and a highlighted path built by
 * HighlightSubEntity. GetNestedReferences and IsPrimary climb through the definitions holding
 * references until they reach a layout.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections.Generic;
using System.Linq;
using Exception = System.Exception;

namespace PlanPrep
{
    public class Functions
    {
        public static bool SelectNestedEntities(Editor ed, out ObjectIdCollection ids, out List<FullSubentityPath> paths)
        {
            ids = new ObjectIdCollection();
            paths = new List<FullSubentityPath>();
            PromptNestedEntityResult pr;
            PromptNestedEntityOptions pOpts = new PromptNestedEntityOptions("\nSelect nested entity: ");
            // AllowNone lets Enter end the loop with status None, which still counts as success;
            // only Cancel makes the method return false.
            pOpts.AllowNone = true;
            do
            {
                pr = ed.GetNestedEntity(pOpts);
                if (pr.Status == PromptStatus.OK)
                {
                    ids.Add(pr.ObjectId);
                    FullSubentityPath path = HighlightSubEntity(pr);
                    if (path != FullSubentityPath.Null)
                    {
                        paths.Add(path);
                    }
                }
            } while (pr.Status == PromptStatus.OK);
            return pr.Status != PromptStatus.Cancel;
        }
        public static FullSubentityPath HighlightSubEntity(PromptNestedEntityResult rs)
        {
            ObjectId id = rs.ObjectId;
            // GetContainers lists the innermost container first, so the list is reversed and the
            // picked entity appended, giving outermost reference, inner references, then the
            // entity.
            var list = new List<ObjectId>(rs.GetContainers());
            list.Reverse();
            list.Add(id);
            SubentityId subentId = new SubentityId(SubentityType.Null, IntPtr.Zero);
            FullSubentityPath path = new FullSubentityPath(list.ToArray(), subentId);
            // list[0] is the outermost reference, or the picked entity itself when it is not
            // nested.
            Entity ent = list[0].GetObject(OpenMode.ForRead) as Entity;
            if (ent is null) { return FullSubentityPath.Null; }
            ent.Highlight(path, false);
            return path;
        }

        public static void GetNestedReferences(ObjectId refId, BlockTableRecord btr,
        ref ObjectIdCollection result)
        {
            foreach (ObjectId id in btr.GetBlockReferenceIds(true, false))
            {
                // refId is added once for each layout-owned reference reached, so it can repeat;
                // other references recurse into the definition that owns them.
                if (IsPrimary(id, out BlockTableRecord owner))
                {
                    result.Add(refId);
                }
                else
                {
                    GetNestedReferences(refId, owner, ref result);
                }
            }
        }

        public static bool IsPrimary(ObjectId id, out BlockTableRecord owner)
        {
            // The cast throws when id is not a block reference.
            BlockReference br = (BlockReference)id.GetObject(OpenMode.ForRead);
            owner = (BlockTableRecord)br.OwnerId.GetObject(OpenMode.ForRead);
            return owner.IsLayout;
        }
    }
}

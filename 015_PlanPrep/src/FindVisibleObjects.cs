/*
 * Collects the ids of the entities in the current space that would be drawn: the entity's own
 * Visible flag is set and its layer is neither off nor frozen. The constructor fills
 * VisibleObjectIds, and callers read the result from it.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace PlanPrep
{
    /// <summary>
    /// The entities of the current space that can be seen: visible themselves, on a layer that is on and
    /// thawed.
    /// </summary>
    public class FindVisibleObjects
    {
        public ObjectIdCollection VisibleObjectIds = new ObjectIdCollection();

        public FindVisibleObjects(Document doc)
        {
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                BlockTableRecord space = (BlockTableRecord)tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead);
                foreach (ObjectId id in space)
                {
                    // Objects that are not entities are skipped, as are entities hidden on their
                    // own.
                    if (!(tr.GetObject(id, OpenMode.ForRead) is Entity ent) || !ent.Visible)
                    {
                        continue;
                    }
                    LayerTableRecord layer = (LayerTableRecord)tr.GetObject(ent.LayerId, OpenMode.ForRead);
                    if (!layer.IsOff && !layer.IsFrozen)
                    {
                        VisibleObjectIds.Add(id);
                    }
                }
                tr.Commit();
            }
        }
    }
}

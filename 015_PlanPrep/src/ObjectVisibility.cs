/*
 * Hide and Show both go through SetVisible, which sets the Visible flag of each given entity in
 * one transaction committed at the end.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace PlanPrep
{
    /// <summary>
    /// Hides or shows entities through their own visibility, leaving their layers as they are.
    /// </summary>
    public static class ObjectVisibility
    {
        public static void Hide(Document doc, ObjectIdCollection ids) => SetVisible(doc, ids, false);

        public static void Show(Document doc, ObjectIdCollection ids) => SetVisible(doc, ids, true);

        private static void SetVisible(Document doc, ObjectIdCollection ids, bool visible)
        {
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in ids)
                {
                    // Each id is opened for write; ids of objects that are not entities are passed
                    // over unchanged.
                    if (tr.GetObject(id, OpenMode.ForWrite) is Entity ent)
                    {
                        ent.Visible = visible;
                    }
                }
                tr.Commit();
            }
        }
    }
}

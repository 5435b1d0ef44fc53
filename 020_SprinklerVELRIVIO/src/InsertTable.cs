using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace SprinklerVELRIVIO
{
    /// <summary>
    /// Puts the list of sprinklers into the drawing: asks the text height, builds the table at the origin and
    /// drags it to the point the user gives. No height, no table; an Esc while dragging leaves it at the origin.
    /// </summary>
    public class InsertTable
    {
        public InsertTable(Document doc, ObjectIdCollection nsvBlkobjectIds)
        {
            double txtHeight = GeneralEngineering.InsertTable.GetTextHeight();
            if (txtHeight == 0)
            {
                return;
            }
            Table table = new CreateTable(doc, txtHeight, nsvBlkobjectIds).Table;
            JigTable jig = new JigTable(table);
            if (doc.Editor.Drag(jig).Status != PromptStatus.OK)
            {
                return;
            }
            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                Table placed = (Table)tr.GetObject(table.ObjectId, OpenMode.ForWrite);
                placed.TransformBy(Matrix3d.Displacement(jig.dragPoint.GetAsVector()));
                tr.Commit();
            }
        }
    }
}

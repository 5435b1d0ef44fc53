/*
 * Adds, hides and erases entities in an AutoCAD drawing database. Each operation runs in its own
 * transaction, commits it, then queues a graphics flush and redraws the editor so the change shows
 * at once. DrawObjects appends entities to the current space and returns the ids of those it
 * added. MakeInvisible and RemoveObject take such id collections. The overloads without a Database
 * use either the active document's database or, for RemoveObject, the database that owns the first
 * id.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.ApplicationServices;

namespace Design_Assistant
{
    public class ObjectsUtils
    {
        /// <summary>
        /// Only entities whose ObjectId is still Null are appended, so entities already in a
        /// database are skipped and left out of the result. For example, three entities of which
        /// one is already in the drawing give two ids, in input order.
        /// </summary>
        public static ObjectIdCollection DrawObjects(Database db, params Entity[] entities)
        {
            
            Editor ed = Application.DocumentManager.GetDocument(db).Editor;
            var ids = new ObjectIdCollection();
            using (var tr = db.TransactionManager.StartTransaction())
            {
                // CurrentSpaceId is whichever of model or paper space is current, and it must be
                // opened for write before AppendEntity can add to it.
                var ms = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;

                foreach (var entity in entities)
                {
                    if (entity.ObjectId == ObjectId.Null)
                    {
                        ids.Add(ms.AppendEntity(entity));
                        // Registering the new entity with the transaction after AppendEntity lets
                        // the commit finalise it; without this call the appended object is not
                        // handled by the transaction.
                        tr.AddNewlyCreatedDBObject(entity, true);
                    }
                }
                tr.Commit();
            }

            // The flush is queued after the commit so UpdateScreen draws the committed entities.
            db.TransactionManager.QueueForGraphicsFlush();
            ed.UpdateScreen();

            return ids;
        }

        /// <summary>
        /// Does the same as the overload above, on the active document's database.
        /// </summary>
        public static ObjectIdCollection DrawObjects(params Entity[] entities)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            Editor ed = Application.DocumentManager.GetDocument(db).Editor;
            var ids = new ObjectIdCollection();
            using (var tr = db.TransactionManager.StartTransaction())
            {
                var ms = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;

                foreach (var entity in entities)
                {
                    if (entity.ObjectId == ObjectId.Null)
                    {
                        ids.Add(ms.AppendEntity(entity));
                        tr.AddNewlyCreatedDBObject(entity, true);
                    }
                }
                tr.Commit();
            }

            db.TransactionManager.QueueForGraphicsFlush();
            ed.UpdateScreen();

            return ids;
        }

/// <summary>
/// Hides the entities by clearing Visible; they stay in the database and keep their ids.
/// </summary>
public static void MakeInvisible(Database db, ObjectIdCollection objids)
{
    Editor ed = Application.DocumentManager.GetDocument(db).Editor;
    using (var tr = db.TransactionManager.StartTransaction())
    {
        tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite);

        foreach (var obj in objids)
        {
            // An id that does not refer to an Entity yields null here, and the next line then
            // throws.
            var entity = tr.GetObject(obj, OpenMode.ForWrite) as Entity;
            entity.Visible = false;
        }

        tr.Commit();
    }
    db.TransactionManager.QueueForGraphicsFlush();
    ed.UpdateScreen();
}


        //remove a single or multiple Acad Object
        public static void RemoveObject(Database db, ObjectIdCollection objids)
        {
            Editor ed = Application.DocumentManager.GetDocument(db).Editor;

            using (var tr = db.TransactionManager.StartTransaction())
            {
                tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite);

                foreach (var obj in objids)
                {
                    var entity = tr.GetObject(obj, OpenMode.ForWrite) as Entity;
                    // Erase marks the entity as erased; this takes effect when the transaction
                    // commits.
                    entity.Erase();
                }
                tr.Commit();
            }
            db.TransactionManager.QueueForGraphicsFlush();
            ed.UpdateScreen();
        }

        public static void RemoveObject(ObjectIdCollection objids)
        {
            // The database is read from the first id, so the collection must hold at least one id.
            // Every id is then opened through this database's transaction.
            Database db = objids[0].Database;

            // An id that is not in any database, such as ObjectId.Null, has no Database, and the
            // method then stops with this exception.
            if (db == null)
            {
                throw new System.Exception("Object not in Database");
            }

            Editor ed = Application.DocumentManager.GetDocument(db).Editor;

            using (var tr = db.TransactionManager.StartTransaction())
            {
                tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite);

                foreach (var obj in objids)
                {
                    var entity = tr.GetObject(obj, OpenMode.ForWrite) as Entity;
                    entity.Erase();
                }
                tr.Commit();
            }
            db.TransactionManager.QueueForGraphicsFlush();
            ed.UpdateScreen();
        }
    }

    
}

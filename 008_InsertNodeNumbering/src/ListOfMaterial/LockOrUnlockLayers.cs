/*
 * Constructing the object does all the work: it gets the document's locked layers from
 * LockedLayers, then passes them with the lockLayers flag to LockUnlockLayers.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace ListOfMaterial
{
    public partial class LockOrUnlockLayers
    {
        Document _doc;
        Editor _ed;
        Database _db;
        public LockOrUnlockLayers(Document doc, bool lockLayers)
        {
            _doc = doc;
            _db = _doc.Database;
            _ed = _doc.Editor;
            var lockedLayer = LockedLayers(_db, _ed);
            LockUnlockLayers(_db, _ed, lockedLayer, lockLayers);
        }
    }
}

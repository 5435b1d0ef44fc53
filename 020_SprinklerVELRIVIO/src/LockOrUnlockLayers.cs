using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System.Collections.Generic;

namespace SprinklerVELRIVIO
{
    public partial class LockOrUnlockLayers
    {
        private Document _doc;
        private Editor _ed;
        private Database _db;

        /// <summary>
        /// Lock or unlock all layers in the drawing except those containing certain entities 
        /// such as AutoSprinkler, Render blocks ets.
        /// </summary>
        /// <param name="doc"> Document</param>
        /// <param name="lockLayers">True to lock false to unlock</param>

        public LockOrUnlockLayers(Document doc, bool lockLayers)
        {

            // All work runs in the constructor, so creating an instance changes the layers at
            // once.
            _doc = doc;
            _db = _doc.Database;
            _ed = _doc.Editor;
            // The layer set is gathered before any change and then handed to the lock or unlock
            // step.
            HashSet<string> lockedLayers = LockedLayers(_db, _ed);

            LockUnlockLayers(_db, _ed, lockedLayers, lockLayers);
        }

      

    }


}

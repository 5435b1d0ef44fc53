/*
 * Returns a block reference's attribute values once per block name, so a caller walking many
 * references with one instance gets each name's values only from its first reference.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;

namespace SprinklerVELRIVIO
{
    public class FindBlockAttribute
    {
        public List<string> BlockAtts = new List<string>();
        /// <summary>
        /// Names already returned on this instance; the list is never cleared, so a fresh instance
        /// is needed to start over.
        /// </summary>
        List<string> _blkRefName = new List<string>();

        public FindBlockAttribute()
        {
            
        }

        public List<string> ReturnAttRefText(ObjectId blkId)
        {
            BlockAtts = new List<string>();
            // Reads from the active document's database, whichever document the id came from.
            using (Transaction tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                BlockReference blockReference = tr.GetObject(blkId, OpenMode.ForRead) as BlockReference;
                // A repeated name returns null rather than an empty list; empty attribute values
                // are kept as empty strings.
                if (_blkRefName.Contains(blockReference.Name))
                {
                    BlockAtts = null;
                    return BlockAtts;
                }
                _blkRefName.Add(blockReference.Name);
                foreach (ObjectId attRefId in blockReference.AttributeCollection)
                {
                    AttributeReference attRef = (AttributeReference)tr.GetObject(attRefId, OpenMode.ForRead);
                    BlockAtts.Add(attRef.TextString);
                }
                tr.Commit();
            }
            return BlockAtts;
        }
    }
}

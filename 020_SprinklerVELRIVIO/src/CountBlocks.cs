/*
 * Counts how many of a set of block references use a given block name, reading all ids in one
 * read-only transaction.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;
using System.Security.AccessControl;

namespace SprinklerVELRIVIO
{
    public class CountBlocks
    {
        public Dictionary<string, string> BlkNameWithCountStr = new Dictionary<string, string>();

        /// <summary>
        /// Names are compared exactly and case-sensitively: for references named A, A and B and
        /// blkName A, it returns 2. A null collection returns 0. The transaction it starts nests
        /// inside any transaction the caller has open.
        /// </summary>
        public static int BlockCount(Document doc, ObjectIdCollection blkobjectIds, string blkName)
        {
            Database db = doc.Database;
            int count = 0;

            //{{block name}{block count}}
            Dictionary<string, double> BlkNameWithCount = new Dictionary<string, double>();

            if (blkobjectIds != null)
            {
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    foreach (ObjectId blkobjId in blkobjectIds)
                    {

                        BlockReference blkRef = tr.GetObject(blkobjId, OpenMode.ForRead) as BlockReference;
                        if (blkRef.Name == blkName)
                        {
                            count++;
                        }
                    }
                    tr.Commit();
                }
            }
            return count;
        }
    }
    }

/*
 * Narrows a selection of block references to the set the command exports, and can check whether a
 * named block definition exists in an external drawing. The constructor holds a document lock for
 * the whole search and stores the result in NSVSprinklerBlocksID. That field is null when nothing
 * is kept, and the command relies on the null to show its not-found alert.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Collections.Generic;
using System.IO;

namespace SprinklerVELRIVIO
{
    public class FindNSVBlocks
    {
        /// <summary>
        /// Null when the search kept no ids; otherwise it holds the ids in selection order.
        /// </summary>
        public ObjectIdCollection NSVSprinklerBlocksID;


        /// <summary>
        /// Locks the document for the search and releases the lock when the search ends.
        /// </summary>
        public FindNSVBlocks(Document doc, ObjectIdCollection selectBlkobjectIds)
        {
            try
            {
                using (doc.LockDocument())
                {
                    NSVSprinklerBlocksID = FindNSVBlkIds(selectBlkobjectIds, doc);
                }
            }
            catch (Exception e)
            {
                throw;
            }
        }
        private ObjectIdCollection FindNSVBlkIds(ObjectIdCollection selectBlkobjectIds, Document doc)
        {
            try
            {
                string HeadsblkDwgAdd = "";
                // Path of the heads library drawing in the bundle.
                HeadsblkDwgAdd = new HeadsAddress().NsvDwgAddress;
                ObjectIdCollection nsvBlkobjectIds = new ObjectIdCollection();
                List<string> uniqueBlkName = new List<string>();
                using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = doc.Database.TransactionManager.StartTransaction()) //<<open the Transaction
                {
                    foreach (ObjectId obj in selectBlkobjectIds)
                    {
                        BlockReference blk = tr.GetObject(obj, OpenMode.ForRead) as BlockReference;
                        string blkName = blk.Name;
                        if (HeadsblkDwgAdd != "")
                        {
                            nsvBlkobjectIds.Add(obj);
                        }

                    }

                    if (nsvBlkobjectIds.Count == 0)
                    {
                        // Returning here skips Commit, so the read-only transaction aborts on
                        // disposal; nothing was changed, so nothing is lost.
                        return null;
                    }
                    tr.Commit();
                }
                return nsvBlkobjectIds;
            }
            catch (Exception e)
            {
                throw;
            }
        }
        /// <summary>
        /// Opens the drawing at sourceDwg into a separate database with no document and checks
        /// whether its block table has blkName. Any failure, such as a missing file, shows an alert
        /// with the message and returns false.
        /// </summary>
        private static bool CheckBlockDefinition(Database thisDb, string sourceDwg, string blkName)
        {
            bool has = false;
            try
            {

                // The first argument skips building default tables and the second marks the
                // database as having no document; using disposes it after the check.
                using (Database sourceDb = new Database(false, true))
                {
                    ObjectIdCollection sourceDefIds = new ObjectIdCollection();
                    // The file is opened for shared reading, with code page conversion allowed and
                    // an empty password.
                    sourceDb.ReadDwgFile(sourceDwg, FileShare.Read, true, "");
                    using (
                      Transaction sourceTx =
                        sourceDb.TransactionManager.StartTransaction()
                    )
                    {
                        // Check for the block definition in the source db


                        if (((BlockTable)sourceTx.GetObject(sourceDb.BlockTableId, OpenMode.ForRead)).Has(blkName))
                        {
                            has = true;
                        }
                        else
                        {
                            has = false;
                        }
                        sourceTx.Commit();
                    }
                }

            }
            catch (System.Exception e1)
            {
                Application.ShowAlertDialog("Error :" + e1.Message);
            }
            return (has);
        }
    }
}

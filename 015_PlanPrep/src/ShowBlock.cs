/*
 * Brings back hidden references of one named block. The constructor and FindInNested walk the
 * current space and nested definitions, setting Visible on matching references whose "isHidden"
 * value is "true". The static ByFrozenLayer uses the "NSVCleanBlocks" dictionary instead. It finds
 * each reference of the named block, including those through anonymous definitions of a dynamic
 * block. Each one with a record moves back to the layer that OldLayer reads from that record.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;
using PlanPrep;
using System;
using System.IO.Compression;
using System.Linq;

namespace PlanPrep
{
    public class ShowBlock
    {
        public ShowBlock(Document doc, string layerName, string blockName)
        {
            try
            {
                using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
                {
                    BlockTableRecord curSpace = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                    foreach (ObjectId id in curSpace)
                    {
                        // Opened for write so Visible can be set on it.
                        BlockReference br = tr.GetObject(id, OpenMode.ForWrite) as Entity as BlockReference;
                        if (br != null)
                        {
                            // A matching reference is shown if flagged "true" and searched if "Not
                            // Set"; any other value leaves it and its contents alone. A reference
                            // with another name is always searched, whatever its own flag, because
                            // the block may sit deeper inside it.
                            if (br.TrueName() == blockName)
                            {
                                var hidden = XDataUtil.ReadXData(tr, id, "NSVCleanBlocks", "isHidden");
                                switch (hidden)
                                {
                                    case "true":
                                        br.Visible = true;
                                        continue;
                                    case "Not Set":
                                        FindInNested(br, layerName, doc, blockName);
                                        break;
                                    default:
                                        continue;
                                }
                            }
                            else
                            {
                                FindInNested(br, layerName, doc, blockName);
                            }
                        }
                    }
                    tr.Commit();
                }
            }
            catch (System.Exception)
            {
                throw;
            }
        }
        /// <summary>
        /// Repeats the constructor's matching rule inside one block definition, in its own
        /// transaction nested in the caller's. Setting Visible here edits the definition, so the
        /// change shows in every reference to it.
        /// </summary>
        private void FindInNested(BlockReference block, string layerName, Document doc, string blockName) 
        {
            try
            {
                using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
                {
                    BlockTableRecord obt = tr.GetObject(block.BlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
                    foreach (ObjectId id in obt)
                    {
                        BlockReference br = tr.GetObject(id, OpenMode.ForWrite) as Entity as BlockReference;
                        if (br != null)
                        {
                            if (br.TrueName() == blockName)
                            {
                                var hidden = XDataUtil.ReadXData(tr, id, "NSVCleanBlocks", "isHidden");
                                switch (hidden)
                                {
                                    case "true":
                                        br.Visible = true;
                                        continue;
                                    case "Not Set":
                                        FindInNested(br, layerName, doc, blockName);
                                        break;
                                    default:
                                        continue;
                                }
                            }
                            else
                            {
                                FindInNested(br, layerName, doc, blockName);
                            }
                        }
                    }
                    tr.Commit();
                }
            }
            catch (System.Exception)
            {
                throw;
            }

        }

        /// <summary>
        /// Returns how many references were moved back to a recorded layer; 0 when the drawing has
        /// no "NSVCleanBlocks" dictionary.
        /// </summary>
        public static int ByFrozenLayer(Document doc, string blockName)
        {
            int count = 0;
            string appName = "NSVCleanBlocks";
            // The lock covers the whole transaction, as changing a drawing from outside a command
            // context requires.
            using (doc.LockDocument())
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            using (BlockTable bt = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead) as BlockTable)
            using (DBDictionary nod = tr.GetObject(doc.Database.NamedObjectsDictionaryId, OpenMode.ForRead) as DBDictionary)
            {
                if (nod.Contains(appName))
                {
                    using (DBDictionary userD = tr.GetObject(nod.GetAt(appName), OpenMode.ForRead) as DBDictionary)
                    {
                        // blockName must name a definition in the block table; the indexer throws
                        // otherwise.
                        BlockTableRecord btr = tr.GetObject(bt[blockName], OpenMode.ForRead) as BlockTableRecord;
                        ObjectIdCollection collection = new ObjectIdCollection();
                        // Changed references to a dynamic block point at anonymous definitions.
                        // This branch therefore collects those definitions, which the loop below
                        // resolves to their references, and the references that still point at
                        // the dynamic definition itself.
                        if (btr.IsDynamicBlock == true)
                        {
                            collection = btr.GetAnonymousBlockIds();
                            // Both branches ask only for references that insert the definition
                            // directly.
                            foreach (ObjectId referenceId in btr.GetBlockReferenceIds(true, true)) collection.Add(referenceId);
                        }
                        else
                        {
                            collection = btr.GetBlockReferenceIds(true, true);
                        }
                        foreach (ObjectId objId in collection)
                        {
                            using (var obj = tr.GetObject(objId, OpenMode.ForWrite))
                            {

                                // An id in the collection is either a reference, handled after
                                // this block, or an anonymous definition, whose own references are
                                // restored here; anything else is skipped.
                                if (!(obj is Entity ent))
                                {
                                    if (!(obj is BlockTableRecord block))
                                    {
                                        continue;
                                    }
                                    
                                    foreach (var item in block.GetBlockReferenceIds(true, true))
                                    {
                                        using (BlockReference reference = tr.GetObject(item, OpenMode.ForWrite) as BlockReference)
                                        {
                                            string oldLayer = OldLayer(tr, userD, reference.Handle);
                                            // References of an anonymous definition without a
                                            // record keep their layer, like the direct references
                                            // below.
                                            if (oldLayer == null) continue;
                                            reference.Layer = oldLayer;
                                            count += 1;
                                        }
                                    }
                                    continue;
                                }
                                string oldLayer2 = OldLayer(tr, userD, ent.Handle);
                                // A reference that was never hidden has no record and keeps its layer.
                                if (oldLayer2 == null) continue;
                                ent.Layer = oldLayer2;
                                // count grows once per reference actually moved, so references
                                // without a record are not counted.
                                count += 1;
                            }
                        }
                    }
                }
                tr.Commit();
            }
            return count;
        }
        /// <summary>
        /// Finds the entry whose key equals the reference's handle text and returns the second
        /// value of its Xrecord as the old layer name, or null when no key matches. Handle text is
        /// hexadecimal, the form FindHiddenBlocks parses, so a reference with handle 32 matches the
        /// key "20". Each call scans the whole dictionary.
        /// </summary>
        private static string OldLayer(Transaction trans, DBDictionary nsvDic, Handle refHandle)
        {
            foreach (DBDictionaryEntry item in nsvDic)
            {
                if (item.Key == refHandle.ToString())
                {
                    using (Xrecord record = (trans.GetObject(item.Value, OpenMode.ForRead)) as Xrecord)
                    {
                        return record.Data.AsArray()[1].Value.ToString();
                    }
                }
            }
            return null;

        }
    }
}

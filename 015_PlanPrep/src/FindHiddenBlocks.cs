/*
 * Collects the names of block references marked hidden, in two ways. The constructor walks the
 * current space and, recursively, each block definition it reaches. For each reference it reads
 * the "isHidden" value stored under the "NSVCleanBlocks" application and fills HideBlocksNames.
 * The static ByFrozenLayer instead reads the "NSVCleanBlocks" dictionary in the named objects
 * dictionary, whose keys are hexadecimal handle strings. It returns the distinct true names of the
 * block references those handles resolve to. FindInNested shares the instance list with the
 * constructor, so names from every nesting level land in one list.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.BoundaryRepresentation;
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PlanPrep
{
    public class FindHiddenBlocks
    {
        public int BlockCount;
        /// <summary>
        /// Filled by the constructor and FindInNested with one entry per hidden reference, so a
        /// name can repeat; HiddenBlocksForm skips repeats when listing them.
        /// </summary>
        public List<string> HideBlocksNames = new List<string>();
        public FindHiddenBlocks(Document doc)
        {
            try
            {
                using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
                {
                    BlockTableRecord curSpace = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                    foreach (ObjectId id in curSpace)
                    {
                        BlockReference br = tr.GetObject(id, OpenMode.ForRead) as Entity as BlockReference;
                        if (br != null)
                        {
                            // Only "true" and "Not Set" lead anywhere: a hidden reference is
                            // recorded and its definition searched, an unset one is only searched,
                            // and any other value skips the reference and everything nested in it.
                            var hidden = XDataUtil.ReadXData(tr, id, "NSVCleanBlocks", "isHidden");
                            if (hidden == "true")
                            {
                                HideBlocksNames.Add(br.Name);
                                FindInNested(br, doc);
                            }
                            else if (hidden == "Not Set")
                            {
                                FindInNested(br, doc);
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
        public static List<string> ByFrozenLayer(Document doc)
        {
            var names = new List<string>();
            string appName = "NSVCleanBlocks";
            using (var tr = doc.TransactionManager.StartTransaction())
            using (DBDictionary nod = tr.GetObject(doc.Database.NamedObjectsDictionaryId, OpenMode.ForRead) as DBDictionary)
            {
                if (nod.Contains(appName))
                {
                    using (DBDictionary userD = tr.GetObject(nod.GetAt(appName), OpenMode.ForRead) as DBDictionary)
                    {
                        foreach (DBDictionaryEntry item in userD)
                        {
                            try
                            {
                                // A key that is not hexadecimal text throws a FormatException,
                                // which the catch below turns into a skip of that entry, as it
                                // does for any other per-entry failure.
                                ObjectId id = HandleToObjectId(doc, item.Key);
                                // An erased reference still resolves to an id from its stored
                                // handle, so it is passed over here.
                                if (id.IsErased)
                                    continue;
                                using (DBObject obj = tr.GetObject(id, OpenMode.ForRead))
                                {
                                    BlockReference source = obj as BlockReference;

                                    if (source == null)
                                    {
                                        continue;
                                    }
                                    // The check before the add keeps each name once, however many
                                    // references of that block have a record.
                                    if(names.Contains(source.TrueName()) == false)
                                    {
                                        names.Add(source.TrueName());
                                    }
                                 }
                            }
                            catch (System.Exception)
                            {
                                // Ignore other things and blocks that are not allowed
                                continue;
                            }
                        }
                    }
                }
                tr.Commit();
            }
            // Empty when the drawing has no "NSVCleanBlocks" dictionary.
            return names;
        }
        /// <summary>
        /// Parses the key text as base 16 into a Handle, so "1A" becomes 26, and asks the database
        /// for its ObjectId without creating one; parse errors propagate to ByFrozenLayer's catch.
        /// </summary>
        private static ObjectId HandleToObjectId(Document doc, string handle)
        {
            long l = Convert.ToInt64(handle, 16);
            Handle h = new Handle(l);
            ObjectId id;

            id = doc.Database.GetObjectId(false, h, 0);

            return id;
        }
        /// <summary>
        /// Searches one block definition with the constructor's rule, recursing into references
        /// that are hidden or unset. Its transaction starts while the caller's is still open, so it
        /// nests inside it. An exception is written to the command line and ends only this
        /// definition's search; the caller's loop goes on with its next reference.
        /// </summary>
        private void FindInNested(BlockReference block, Document doc)
        {
            try
            {
                using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
                {
                    BlockTableRecord obt = tr.GetObject(block.BlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
                    foreach (ObjectId id in obt)
                    {
                        BlockReference br = tr.GetObject(id, OpenMode.ForRead) as Entity as BlockReference;
                        if (br != null)
                        {
                            var hidden = XDataUtil.ReadXData(tr, id, "NSVCleanBlocks", "isHidden");
                            // Here "continue" and "break" both lead to the next entity of the
                            // definition.
                            switch (hidden) 
                            {
                                case "true":
                                    HideBlocksNames.Add(br.Name);
                                    FindInNested(br, doc);
                                    continue;
                                case "Not Set":
                                    FindInNested(br, doc);
                                    break;
                                default:
                                    continue;
                            }
                        }
                    }
                    tr.Commit();
                }
            }
            catch (System.Exception ex)
            {
                doc.Editor.WriteMessage("\nError occured: " + ex.Message);
            }
        }
    }
}

/*
 * Inserts one node block reference described by a NodeProperties value and gives it attribute
 * references that carry the node's values. The constructor runs four steps in a fixed order. First
 * it brings the named block in from a block library drawing if the current drawing lacks it. Then
 * it adds "Number" attribute definitions if the block has none, inserts a reference at the origin
 * in the current space, and creates an attribute reference for each definition. The first two
 * steps commit their own transactions, so the later steps, which run in the caller's transaction,
 * can find the block by name.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Windows.Forms;

using Microsoft.Office.Interop.Excel;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;

using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using PelnoFen;
using NorbeDor;

namespace InsertNodeNumbering
{
    public class CreateBlockRefrenceWithAttribute
    {
        private Document _dwg;
        private Database _db;
        private Editor _ed;

        public BlockReference BlkRef;
        /// <summary>
        /// Maps each attribute reference id to the id of the definition it was built from.
        /// </summary>
        public Dictionary<ObjectId, ObjectId> Attributes = new();

        public CreateBlockRefrenceWithAttribute(NodeProperties nodeProperties, Document dwg, Transaction tr)
        {
            _dwg = dwg;
            _db = _dwg.Database;
            _ed = _dwg.Editor;
            
            //check and load Block
            ImportBlock(nodeProperties.NodeName);

            //check and create attribute
            DefinedAttribute(nodeProperties);

            //create blockRef
            var blkRef = this.CreateBlockRefWithAttribute(nodeProperties, tr);

            //Assign attribute to block 
            blkRef = AssignAtrribute(nodeProperties, blkRef, tr);

            this.BlkRef = blkRef;
        }
        /// <summary>
        /// Inserts at the origin with NodeRotation, then scales about the insertion point so the
        /// position stays at the origin. The reference joins the caller's transaction and is saved
        /// only if the caller commits.
        /// </summary>
        BlockReference CreateBlockRefWithAttribute(NodeProperties nodeProperties, Transaction tr)
        {
            BlockTable? blockTable = tr.GetObject(_db.BlockTableId, OpenMode.ForWrite) as BlockTable;
            BlockTableRecord? blktdId = tr.GetObject(blockTable[nodeProperties.NodeName], OpenMode.ForWrite) as BlockTableRecord;
            BlockReference blockReference = new(Point3d.Origin, blktdId.ObjectId)
            {
                Rotation = nodeProperties.NodeRotation
            };
            Point3d insertionPt = blockReference.Position;
            Matrix3d scaling = Matrix3d.Scaling(nodeProperties.NodeScale, insertionPt);
            blockReference.TransformBy(scaling);
            _ = (tr.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord).AppendEntity(blockReference);

            tr.AddNewlyCreatedDBObject(blockReference, true);
            return blockReference;
        }
        /// <summary>
        /// Walks the block definition's entities and, for each attribute definition, builds a
        /// reference from it, appends it to blkRef and records the pair in Attributes. Single nodes
        /// put NodeValue[0] in every attribute. Double nodes put NodeValue[0], bottom-aligned, in
        /// the first definition met and NodeValue[1], top-aligned, in any definition after it. The
        /// values and justification are also written onto the definitions.
        /// </summary>
        BlockReference AssignAtrribute(NodeProperties nodeProperties, BlockReference blkRef, Transaction tr)
        {
            // Counts attributes for double nodes: it stays 1 until the first definition has been
            // handled, then is 2 for the rest.
            int attNumber = 1;
            ObjectId attRefId = default;
            BlockTable blockTable = tr.GetObject(_db.BlockTableId, OpenMode.ForWrite) as BlockTable;
            foreach (ObjectId objIdInBlk in tr.GetObject(blockTable[nodeProperties.NodeName], OpenMode.ForWrite) as BlockTableRecord)
            {
                Entity entinBlkDef = tr.GetObject(objIdInBlk, OpenMode.ForWrite) as Entity;

                if (entinBlkDef is not AttributeDefinition) continue;

                AttributeDefinition attdef = tr.GetObject(objIdInBlk, OpenMode.ForRead) as AttributeDefinition;
                AttributeReference attributeRef = new();

                attributeRef.SetAttributeFromBlock(attdef, blkRef.BlockTransform);
                attributeRef.AdjustAlignment(blkRef.Database);// very important sets attrib to right position in xclip

                // The height taken from the definition is replaced by 205 and then scaled by
                // NodeScale about the reference's position, so a NodeScale of 0.5 gives 102.5
                // while the position itself does not move.
                attributeRef.Height = 205;
                attributeRef.Position = blkRef.Position;
                Point3d insertionPt = attributeRef.Position;
                Matrix3d scaling = Matrix3d.Scaling(nodeProperties.NodeScale, insertionPt);
                attributeRef.TransformBy(scaling);

                    if (attdef is not null)
                {
                    // NodeType is matched against the exact strings "Single" and "Double"; any
                    // other value appends no attribute reference.
                    if (nodeProperties.NodeType == "Single")
                    {
                        attdef.TextString = nodeProperties.NodeValue[0].ToString();
                        attdef.Justify = AttachmentPoint.MiddleCenter;
                        attributeRef.TextString = nodeProperties.NodeValue[0].ToString();
                        attributeRef.Justify = AttachmentPoint.MiddleCenter;
                        attRefId = blkRef.AttributeCollection.AppendAttribute(attributeRef);

                        tr.AddNewlyCreatedDBObject(attributeRef, true);

                    }
                    else if (nodeProperties.NodeType == "Double")
                    {
                        if (attNumber == 1)
                        {
                            attdef.Justify = AttachmentPoint.BottomCenter;
                            attdef.TextString = nodeProperties.NodeValue[0].ToString();
                            attributeRef.Justify = AttachmentPoint.BottomCenter;
                            attributeRef.TextString = nodeProperties.NodeValue[0].ToString();
                            attNumber++;
                        }
                        else
                        {
                            attdef.Justify = AttachmentPoint.TopCenter;
                            attributeRef.Justify = AttachmentPoint.TopCenter;
                            attributeRef.TextString = nodeProperties.NodeValue[1].ToString();
                            attdef.TextString = nodeProperties.NodeValue[1].ToString();
                        }
                        attRefId = blkRef.AttributeCollection.AppendAttribute(attributeRef);

                        tr.AddNewlyCreatedDBObject(attributeRef, true);
                        
                    }
                            Attributes.Add(attRefId, attdef.ObjectId);
                }
            }
            return blkRef;
        }
        /// <summary>
        /// Uses a short read transaction only to test for the name. The import works on the
        /// database directly and is in place before DefinedAttribute looks the block up.
        /// </summary>
        void ImportBlock(string blockName)
        {
            using (Transaction trBlk = _db.TransactionManager.StartTransaction())
            {
                if (!(trBlk.GetObject(_db.BlockTableId, OpenMode.ForRead) as BlockTable).Has(blockName))
                {
                    GetBlockFromSourceFile(_db, blockName); 
                }
                trBlk.Commit();
            }
        }
        /// <summary>
        /// Adds AttNumber definitions tagged "Number" with height 200, but only when the block has
        /// no attribute definitions, so a block that already carries any keeps its own. For
        /// example, AttNumber 2 on a block without attributes gives two definitions, which
        /// AssignAtrribute later fills as the bottom and top values of a double node.
        /// </summary>
        void  DefinedAttribute(NodeProperties nodeProperties)
        {
            using (Transaction tr = _db.TransactionManager.StartTransaction())
            {
                BlockTable blockTable = tr.GetObject(_db.BlockTableId, OpenMode.ForWrite) as BlockTable;
                BlockTableRecord blktdId = tr.GetObject(blockTable[nodeProperties.NodeName], OpenMode.ForWrite) as BlockTableRecord;
                if (!blktdId.HasAttributeDefinitions)
                {
                    blktdId.UpgradeOpen();
                    
                    for (int i = 0; i < nodeProperties.AttNumber; i++)
                    {
                        var attributedefinition = new AttributeDefinition
                        {
                            Tag = "Number",
                            Invisible = false,
                            Height = 200
                        };
                        AttributeDefinition attDef = attributedefinition;
                        blktdId.AppendEntity(attDef);
                        tr.AddNewlyCreatedDBObject(attDef, true);
                    }
                }
                // Committed before CreateBlockRefWithAttribute runs, so the new definitions are
                // part of the block it references.
                tr.Commit();
            }
        }
        /// <summary>
        /// Loads the library drawing into a side database with no document and collects the id of
        /// the first record that is neither anonymous nor a layout and has the requested name. It
        /// then clones that record into destDb's block table. If no record matches, the id
        /// collection stays empty.
        /// </summary>
        void GetBlockFromSourceFile(Database destDb, string blockName)
        {
            string fileName = "C:/NSV/Blocks/Blocks.dwg"; //the CONSTANT path where the blocks are

            var sourceDb = new Database(false, true);
            sourceDb.ReadDwgFile(fileName, FileShare.Read, true, "");
            var blockIds = new ObjectIdCollection();// An array of the blockID's

            using (Transaction tr = sourceDb.TransactionManager.StartTransaction())
            {
                var bt = (BlockTable)tr.GetObject(sourceDb.BlockTableId, OpenMode.ForRead, false);
                foreach (ObjectId btrId in bt)
                {
                    var btr = (BlockTableRecord)tr.GetObject(btrId,
                               OpenMode.ForRead, false);
                    //if they are normal blocks and the names match fill them 
                    // in. This is because we cannot specify which block without 
                    // iterating through the source db
                    if (!(btr.IsAnonymous || btr.IsLayout)
                          && btr.Name == blockName)
                    {
                        blockIds.Add(btrId);
                        break;
                    }
                    btr.Dispose();
                }

                //Commit the transaction.
                tr.Commit();
            }

            var mapping = new IdMapping();
            // Replace would overwrite a record of the same name in the destination, but
            // ImportBlock calls this only when the name is absent. The source database is disposed
            // once cloning is done.
            sourceDb.WblockCloneObjects(blockIds, destDb.BlockTableId,
                                        mapping, DuplicateRecordCloning.Replace, false);
            sourceDb.Dispose();
        }
    }
}

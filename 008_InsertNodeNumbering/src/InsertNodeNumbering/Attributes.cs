/*
 * Builds and reads the numbered text attributes of node blocks. Define adds "Number" attribute
 * definitions to a block record, at most once per record. Assign gives a placed SingleNode or
 * DoubleNode reference one attribute per definition, fills it from the node numbers, and returns a
 * map from each new attribute id to its definition id, which the placement jig uses to redraw the
 * attributes. GetBlockAttribute reads the texts back in collection order, and callers take them as
 * the node numbers.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using PelnoFen;
using System;
using System.Collections.Generic;

namespace InsertNodeNumbering
{
    public class Attributes
    {
        public static void Define(ObjectId blkId, int attCount, Document doc, Enums.Unit unit)
        {
            var db = doc.Database;

            // Text height depends on the drawing unit: 200 for millimeters and 10 for any other
            // unit.
            double height;
            if (unit == Enums.Unit.Millimeters)
            {
                height = 200;
            }
            else
            {
                height = 10;
            }

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                var bt = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForWrite);
                var acBlkTblRec = (BlockTableRecord)tr.GetObject(blkId, OpenMode.ForWrite);

                // Definitions are only added when the record has none, so a second call on the
                // same block adds nothing and ignores attCount.
                if (!acBlkTblRec.HasAttributeDefinitions)
                {
                    acBlkTblRec.UpgradeOpen();

                    for (int i = 0; i < attCount; i++)
                    {
                        var ad = new AttributeDefinition();
                        ad.Tag = "Number";
                        ad.Height = height;
                        ad.Invisible = false;
                        ObjectId id = acBlkTblRec.AppendEntity(ad);
                        tr.AddNewlyCreatedDBObject(ad, true);
                    }
                }
                // The commit stores the new definitions. Without it they would be discarded when
                // the transaction is disposed.
                tr.Commit();
            }
        }

        /// <summary>
        /// The caller owns tr and must commit it. blkRef must already be in the database, because
        /// the new references are appended to it and registered with tr. nodeIds needs one entry
        /// for a SingleNode and two for a DoubleNode. Exceptions reach the caller unchanged.
        /// </summary>
        public static Dictionary<ObjectId, ObjectId> Assign(BlockReference blkRef, Transaction tr, Document doc, List<string> nodeIds)
        {
            try
            {
                // The counter only matters for DoubleNode. The first definition found takes
                // nodeIds[0] and every later one takes nodeIds[1].
                int counter = 1;
                ObjectId id = new();

                BlockTableRecord acBlkTblRec = tr.GetObject(blkRef.BlockTableRecord, OpenMode.ForWrite) as BlockTableRecord;
                Dictionary<ObjectId, ObjectId> atts = new();

                if (acBlkTblRec.HasAttributeDefinitions)
                {
                    foreach (ObjectId attId in acBlkTblRec)
                    {
                        if (tr.GetObject(attId, OpenMode.ForWrite) is AttributeDefinition)
                        {
                            AttributeDefinition attDef = (AttributeDefinition)tr.GetObject(attId, OpenMode.ForRead);

                            AttributeReference att = new AttributeReference();

                            // Copies the definition's properties, placed through the reference's
                            // transform. The height set next replaces the height copied from the
                            // definition.
                            att.SetAttributeFromBlock(attDef, blkRef.BlockTransform);

                            att.Height = 205;

                            if (attDef != null)
                            {
                                if (blkRef.Name == "SingleNode")
                                {
                                    att.Visible = true;
                                    att.TextString = nodeIds[0].ToString();
                                    attDef.TextString = nodeIds[0].ToString();
                                    att.Justify = AttachmentPoint.MiddleCenter;
                                    att.AlignmentPoint = blkRef.Position;

                                    // A SingleNode number is centred on the insertion point. For a
                                    // block with one definition, one reference holds nodeIds[0].
                                    id = blkRef.AttributeCollection.AppendAttribute(att);
                                    tr.AddNewlyCreatedDBObject(att, true);
                                }
                                else if (blkRef.Name == "DoubleNode")
                                {
                                    if (counter == 1)
                                    {
                                        // In a DoubleNode, the first number is bottom-justified
                                        // and the second top-justified, so they stack around the
                                        // alignment point.
                                        att.Justify = AttachmentPoint.BottomCenter;
                                        attDef.TextString = nodeIds[0].ToString();
                                        att.TextString = nodeIds[0].ToString();
                                        counter++;
                                    }
                                    else
                                    {
                                        attDef.TextString = nodeIds[1].ToString();
                                        att.Justify = AttachmentPoint.TopCenter;
                                        att.TextString = nodeIds[1].ToString();
                                    }

                                    id = blkRef.AttributeCollection.AppendAttribute(att);
                                    tr.AddNewlyCreatedDBObject(att, true);
                                }
                                // The key is the new reference and the value is its definition.
                                // The jig looks these up in WorldDraw to re-apply each definition.
                                atts.Add(id, attDef.ObjectId);
                            }
                        }
                    }
                }

                return atts;
            }
            catch (System.Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Opens its own transaction. The texts come back in the order of the reference's attribute
        /// collection, so for a DoubleNode built by Assign, index 0 is the first number appended.
        /// </summary>
        public static List<string> GetBlockAttribute(BlockReference node, Document doc)
        {
            List<string> paths = new List<string>();
            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                foreach (ObjectId attId in node.AttributeCollection)
                {
                    AttributeReference attRef = tr.GetObject(attId, OpenMode.ForWrite) as AttributeReference;
                    if (attRef != null)
                    {
                        paths.Add(attRef.TextString);
                    }
                }
                tr.Commit();
            }

            return paths;
        }
    }
}

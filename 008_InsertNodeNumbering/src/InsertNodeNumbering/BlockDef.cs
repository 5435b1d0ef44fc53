/*
 * Makes sure the drawing has the two block definitions "SingleNode" and "DoubleNode" and exposes
 * their ids. The constructor looks up each name in one write transaction. Only when a name is
 * missing does it build the octagon geometry with CreateBlkDef and then add attribute definitions
 * with SetAttributesToBlockDef. SetAttributesToBlockDef finds the new record by name, so it must
 * run after CreateBlkDef. Existing definitions are reused untouched, so a drawing that already has
 * them keeps whatever attributes they carry.
 */
using System;
using System.Windows.Forms;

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
    public class BlockDef
    {
        public ObjectId SingleBlkDef { get; private set; }
        public ObjectId DoubleBlkDef { get; private set; }

        public BlockDef(Database db)
        {
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable blockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite) as BlockTable;

                if (blockTable.Has("SingleNode"))
                {
                    SingleBlkDef = blockTable["SingleNode"];
                }
                else
                {
                    SingleBlkDef = CreateBlkDef("SingleNode", blockTable, tr);
                    SetAttributesToBlockDef("SingleNode", blockTable, tr);
                }

                if (blockTable.Has("DoubleNode"))
                {
                    DoubleBlkDef = blockTable["DoubleNode"];
                }
                else
                {
                    DoubleBlkDef = CreateBlkDef("DoubleNode", blockTable, tr);
                    SetAttributesToBlockDef("DoubleNode", blockTable, tr);
                }

                // Nothing reaches the drawing until this commit; an exception before it aborts the
                // transaction and discards both new definitions.
                tr.Commit();
            }
        }
        /// <summary>
        /// Adds "ID" attribute definitions to a newly created record. For "SingleNode" it appends
        /// one middle-centred definition of height 200. For "DoubleNode" it first appends a
        /// bottom-centred one, then turns the first definition into a top-centred one; both have
        /// height 160.
        /// </summary>
        void SetAttributesToBlockDef(string blkDefName, BlockTable bt, Transaction tr)
        {
            ObjectId blkdefId = bt[blkDefName];
            if (blkdefId == ObjectId.Null)
            {
                throw new System.Exception("typo in creating block def");
            }
            BlockTableRecord blktr = (BlockTableRecord)tr.GetObject(blkdefId, OpenMode.ForWrite);
            blktr.UpgradeOpen();

            var headerAttributedefinition = new AttributeDefinition
            {
                Tag = "ID",
                Invisible = false,
                Height = 200,
                Justify = AttachmentPoint.MiddleCenter
            };
            // attDefBlockId refers to the same object as headerAttributedefinition, so the
            // DoubleNode changes below alter the definition appended at the end.
            AttributeDefinition attDefBlockId = headerAttributedefinition;
            
            if (blkDefName == "DoubleNode")
            {
                attDefBlockId.Justify = AttachmentPoint.TopCenter;
                attDefBlockId.Height = 160;
                
                var attributedefinition = new AttributeDefinition
                {
                    Tag = "ID",
                    Invisible = false,
                    Height = 160,
                    Justify = AttachmentPoint.BottomCenter
                };
                AttributeDefinition attDef = attributedefinition;
                blktr.AppendEntity(attDef);
                tr.AddNewlyCreatedDBObject(attDef, true);
            }

            blktr.AppendEntity(attDefBlockId);
            tr.AddNewlyCreatedDBObject(attDefBlockId, true);
        }
        ObjectId CreateBlkDef(string blkName, BlockTable blockTable, Transaction tr)
        {
            // side / 2 is integer division, giving 125, and hyp = 250 · cos 45° ≈ 176.78. The
            // eight vertices form a regular octagon of side 250 centred on the origin: from (-125,
            // 301.78) to (-301.78, 125) spans 176.78 in both x and y, which is again 250 long.
            int side = 250;
            var hyp = side * Math.Cos(Math.PI/4.0);
            Polyline polyline = new Polyline();

            polyline.AddVertexAt(0, new Point2d(-side / 2, (side / 2 + hyp)), 0, 0, 0);
            polyline.AddVertexAt(1, new Point2d(-side / 2 - hyp, side / 2), 0, 0, 0);
            polyline.AddVertexAt(2, new Point2d(-side / 2 - hyp, -side / 2), 0, 0, 0);
            polyline.AddVertexAt(3, new Point2d(-side / 2, -side / 2 - hyp), 0, 0, 0);
            polyline.AddVertexAt(4, new Point2d(side / 2, -side / 2 - hyp), 0, 0, 0);
            polyline.AddVertexAt(5, new Point2d(side / 2 + hyp, -side / 2), 0, 0, 0);
            polyline.AddVertexAt(6, new Point2d(side / 2 + hyp, side / 2), 0, 0, 0);
            polyline.AddVertexAt(7, new Point2d(side / 2, side / 2 + hyp), 0, 0, 0);
            polyline.Closed = true;

            BlockTableRecord btr = new BlockTableRecord();
            {
                btr.Name = blkName;
            }
            btr.AppendEntity(polyline);
            if (blkName == "DoubleNode")
            {
                // Parameter 1.5 is the midpoint of the edge from vertex 1 to 2, (-301.78, 0), and
                // 5.5 is the midpoint of vertex 5 to 6, (301.78, 0), so the line splits the
                // octagon horizontally through its centre.
                btr.AppendEntity(new Line(polyline.GetPointAtParameter(1.5), polyline.GetPointAtParameter(5.5)));
            }

            // Adding the record to the block table gives it the id returned here; the transaction
            // must also register it so that it is saved on commit.
            var id = blockTable.Add(btr);
            tr.AddNewlyCreatedDBObject(btr, true);
            return id;
        }
    }
}

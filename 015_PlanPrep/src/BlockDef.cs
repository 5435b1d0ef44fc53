/*
 * Builds a new block definition for a ceiling code label in one transaction. The closed frame is
 * sized from the text height and the longest value in the elevations dictionary. The definition
 * gets the first unused numbered name and a middle-centred CODE attribute at its origin. The
 * caller passes the last count it used and reads the new one back from BlkDefCount, with BlkDef
 * holding the new definition's id.
 */
using System.Collections;
using System.Collections.Specialized;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using GeneralEngineering;

namespace PlanPrep
{
    /// <summary>
    /// Makes the block of a ceiling code: a frame round a CODE attribute in the chosen text style and
    /// height, wide enough for the longest height in the dictionary. Each call makes a new definition,
    /// "NSVCeilingCode" and the next free count, and hands the count back in BlkDefCount.
    /// </summary>
    public class BlockDef
    {
        public ObjectId BlkDef;
        public int BlkDefCount;

        public BlockDef(Database db, TextProperties textProperties, StringDictionary hatchElevations, int blkDefCount)
        {
            BlkDefCount = blkDefCount;
            // Starts at 1, so an empty dictionary still gives a frame one character wide.
            int longest = 1;
            foreach (DictionaryEntry entry in hatchElevations)
            {
                longest = System.Math.Max(longest, ((string)entry.Value).Length);
            }
            double height = textProperties.TextHeight;
            // Each character counts as 0.8 of the text height, plus one height of margin. For
            // example, with height 2.5 and a longest value of 4 characters, halfWidth is
            // (4*0.8*2.5+2.5)/2 = 5.25 and halfHeight is 2.5, so the frame is 10.5 by 5.
            double halfWidth = (longest * 0.8 * height + height) / 2, halfHeight = height;

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
                string name;
                // The count is raised before the first test. Passing 3 tries NSVCeilingCode4 first
                // and goes on past any name the table already has.
                do
                {
                    BlkDefCount++;
                    name = "NSVCeilingCode" + BlkDefCount;
                }
                while (bt.Has(name));

                BlockTableRecord btr = new BlockTableRecord { Name = name, Origin = Point3d.Origin };
                bt.UpgradeOpen();
                BlkDef = bt.Add(btr);
                tr.AddNewlyCreatedDBObject(btr, true);

                Polyline frame = new Polyline();
                frame.AddVertexAt(0, new Point2d(-halfWidth, -halfHeight), 0, 0, 0);
                frame.AddVertexAt(1, new Point2d(halfWidth, -halfHeight), 0, 0, 0);
                frame.AddVertexAt(2, new Point2d(halfWidth, halfHeight), 0, 0, 0);
                frame.AddVertexAt(3, new Point2d(-halfWidth, halfHeight), 0, 0, 0);
                frame.Closed = true;
                frame.Layer = "0";
                btr.AppendEntity(frame);
                tr.AddNewlyCreatedDBObject(frame, true);

                AttributeDefinition code = new AttributeDefinition(Point3d.Origin, "", "CODE", "Ceiling height", textProperties.TextStyleId);
                code.Height = height;
                code.Justify = AttachmentPoint.MiddleCenter;
                code.AlignmentPoint = Point3d.Origin;
                code.Layer = "0";
                btr.AppendEntity(code);
                tr.AddNewlyCreatedDBObject(code, true);
                tr.Commit();
            }
        }
    }
}

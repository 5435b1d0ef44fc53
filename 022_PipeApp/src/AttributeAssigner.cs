/*
 * Attaches a label to a newly created block reference and places it beside the block. Assign adds
 * the reference to the current space, builds one attribute from the connection type, Z connection
 * size and riser length in InputData, then asks GetMarginAndJustify for an offset and
 * justification. GetMarginAndJustify derives both from the block's geometric extents and
 * InputData.RotationAngle. Because Assign appends the block before reading its extents, the block
 * must not already belong to a database. The transaction commits both the block and the attribute
 * together.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen;


namespace PipeApp
{
    internal class AttributeAssigner
    {
        public static void Assign(BlockReference blkref)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            var ed = doc.Editor;

            double textSize = InputData.TextHeight;

            // The reference and its attribute are appended and registered in this one transaction,
            // so a failure before Commit leaves neither in the drawing.
            using (var tr = db.TransactionManager.StartTransaction())
            {
                var blockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                blockTableRecord.AppendEntity(blkref);
                tr.AddNewlyCreatedDBObject(blkref, true);

                AttributeReference attributeReference = new AttributeReference()
                {
                    Tag = "CONNECTIONTYPE"
                };

                // For example, values RN, 2 and 300 produce the text "RN - 2 - 300".
                attributeReference.TextString = $"{InputData.ConnectionType} - {InputData.ZConnectionSize} - {InputData.RiserLenght}";
                attributeReference.Position = blkref.Position;
                attributeReference.Height = textSize;
                // This is a second name for the same attribute object, not a copy, so every
                // setting made through either name lands on one attribute.
                AttributeReference attributeReference1 = attributeReference;
                // Justify is set inside this call before AlignmentPoint is assigned, and for a
                // non-left justification the AlignmentPoint is what positions the text.
                var vec = GetMarginAndJustify(attributeReference, blkref);
                attributeReference1.AlignmentPoint = blkref.Position + vec;
                attributeReference1.Layer = PelnoFen.Enums.NSVLayers.SPMNoPlot3Dues.ToString();
                // Colour index 256 is ByLayer, so the text takes its colour from the layer set
                // above.
                attributeReference1.ColorIndex = 256;
                blkref.AttributeCollection.AppendAttribute(attributeReference1);
                tr.AddNewlyCreatedDBObject(attributeReference1, true);
                tr.Commit();
            }

        }

        /// <summary>
        /// Returns half of a vector between two corners of the block's bounding box, chosen by
        /// rotation angle, and sets the attribute's Rotation and Justify as a side effect. Example:
        /// for extents (0,0)-(4,2) and angle 0, topLeft is (0,2) and topRight is (4,2), so the
        /// offset is (2,0,0).
        /// </summary>
        private static Vector3d GetMarginAndJustify(AttributeReference attributeReference, BlockReference blkref)
        {
            Vector3d offset = Vector3d.XAxis;
            // The corners stay at the origin unless the connection type is RN, so for any other
            // type every matched case returns a zero offset.
            Point3d topLeft = Point3d.Origin, bottomLeft = Point3d.Origin, bottomRight = Point3d.Origin, topRight = Point3d.Origin;

            if(InputData.ConnectionType == ConnectionType.RN)
            {
                Extents3d extents = blkref.GeometricExtents;

                topLeft = new Point3d(extents.MinPoint.X, extents.MaxPoint.Y, 0);
                bottomLeft = extents.MinPoint;
                bottomRight = new Point3d(extents.MaxPoint.X, extents.MinPoint.Y, 0);
                topRight = extents.MaxPoint;
            }

            // Each case is an exact double comparison against a rounded multiple of a quarter
            // turn. An angle that matches no case leaves Rotation and Justify unchanged and
            // returns the initial X-axis unit vector.
            switch (InputData.RotationAngle)
            {
                case 0:
                    {
                        attributeReference.Rotation = InputData.RotationAngle;
                        offset = (topLeft.GetVectorTo(topRight)) / 2;
                        attributeReference.Justify = AttachmentPoint.MiddleLeft;
                        break;
                    }
                case 0.79:
                    {
                        attributeReference.Rotation = InputData.RotationAngle;
                        
                        offset = (bottomLeft.GetVectorTo(topRight)) / 2;
                        attributeReference.Justify = AttachmentPoint.MiddleLeft;
                        break;
                    }
                case 1.57:
                    {
                        attributeReference.Rotation = InputData.RotationAngle;

                        offset = (bottomLeft.GetVectorTo(topLeft)) / 2;
                        attributeReference.Justify = AttachmentPoint.MiddleLeft;
                        break;
                    }
                case 2.36:
                    {
                        attributeReference.Rotation = -0.79;

                        offset = (bottomRight.GetVectorTo(topLeft)) / 2;
                        attributeReference.Justify = AttachmentPoint.MiddleRight;
                        break;
                    }
                // This case leaves Rotation at whatever value the attribute already had.
                case 3.14:
                    {
                        offset = (topRight.GetVectorTo(topLeft)) / 2;
                        attributeReference.Justify = AttachmentPoint.MiddleRight;

                        break;
                    }
                case 3.93:
                    {
                        attributeReference.Rotation = 0.79;

                        offset = (topRight.GetVectorTo(bottomLeft)) / 2;
                        attributeReference.Justify = AttachmentPoint.MiddleRight;

                        break;
                    }
                case 4.71:
                    {
                        attributeReference.Rotation = 1.57;

                        offset = (topRight.GetVectorTo(bottomRight)) / 2;
                        attributeReference.Justify = AttachmentPoint.MiddleRight;
                        break;
                    }
                case 5.5:
                    {
                        attributeReference.Rotation = -0.79;

                        offset = (topLeft.GetVectorTo(bottomRight)) / 2;
                        attributeReference.Justify = AttachmentPoint.MiddleLeft;
                        break;
                    }
            }
            return offset;
        }
    }
}

/*
 * Places a rectangular grid of sprinkler blocks inside a layout area, dimensions it, and can later
 * remove that placement. Draw opens one transaction and builds the grid row by row into the
 * current space, setting each block's attributes as it goes. It then passes the new block ids to
 * AddDimensionToSprinkler, which adds dimensions inside the same transaction: distances to the
 * walls for a single sprinkler, or spacing to the neighbours for several. Draw returns the block
 * ids followed by the dimension ids, and Erase takes such a collection back, erases its block
 * references and aligned dimensions, and then empties it.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Windows;
using PelnoFen.Enums;
using System;
using System.Collections.Generic;
using System.Linq;
using BC = NSVLibUtils.AttributeUtils;

namespace sprinklerArrange
{
    public  class Options
    {
        public ObjectIdCollection ObjIdCol = new ObjectIdCollection();

        public static ObjectIdCollection Draw(Autodesk.AutoCAD.ApplicationServices.Document doc, LayoutOptions option , Sprinkler sprinkler)
        {
            ObjectIdCollection objIdCollection = new ObjectIdCollection();
            // Block definition used for every grid cell; each placed sprinkler is a reference to
            // this same definition.
            ObjectId blkRecId = sprinkler.PendentBlockRef;
            Database database = doc.Database;
            using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = database.TransactionManager.StartTransaction())

            {
                BlockTable blockTable = tr.GetObject(database.BlockTableId, OpenMode.ForRead) as BlockTable;
                // Opened for write because every new block reference is appended to whichever
                // space is current.
                BlockTableRecord currntSpa = tr.GetObject(database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;

                // Only the first two layout points set the grid's lower-left corner. Taking the
                // minimum of each coordinate lets those two corners be picked in either order.
                double minY = Math.Min(sprinkler.LayoutAreaPoints[0].Y, sprinkler.LayoutAreaPoints[1].Y);
                double minX = Math.Min(sprinkler.LayoutAreaPoints[0].X, sprinkler.LayoutAreaPoints[1].X);

                // Example: area corners (0,0) and (20,15) with wall offsets 2 and 1.5 put the
                // first sprinkler at (2,1.5).
                Point3d startPoint = new Point3d(minX + option.DistFromWallInXdirection , minY + option.DistFromWallInYdirection, 0);

                BlockReference[,] matrix = new BlockReference[option.sprNumInXAxis, option.sprNumInYAxis];

                // The outer loop walks rows along Y and the inner loop walks columns along X, so
                // ids are added row by row from the lower-left. With spacing 4 x 5 and a 2 by 2
                // grid starting at (2,1.5), the order is (2,1.5), (6,1.5), (2,6.5), (6,6.5).
                // AddDimensionToSprinkler takes the first id as the lower-left sprinkler.
                for (int j = 0; j < option.sprNumInYAxis; j++)
                {
                    for (int i = 0; i < option.sprNumInXAxis; i++)
                    {
                        BlockReference blockReference = new BlockReference(startPoint, blkRecId);                      
                        blockReference.Layer = BRAVOTRALayers.Pendents.ToString();
                        // A nonzero Scale is applied for any unit. With a zero scale, meter
                        // drawings keep the block's default scale factors.
                        if (sprinkler.Scale != 0)
                        {
                            blockReference.ScaleFactors = new Scale3d(sprinkler.Scale);
                        }
                        else if (sprinkler.Unit ==   Unit.Feet)
                        {
                            // Without a scale, feet drawings scale the block to 0.04.
                            blockReference.ScaleFactors = new Scale3d(0.04);
                        }
                        ObjectId aObjId = currntSpa.AppendEntity(blockReference);
                        tr.AddNewlyCreatedDBObject(blockReference, true);

                        // BlockRefAttributeUpdation 
                        BC.AssignAttributeToBlock(blockReference.ObjectId, sprinkler_layout_guide.InputData.SrpinklerAttribute, true, true);

                        objIdCollection.Add(aObjId);
                        // Step one column to the right; Y stays the same until the row ends.
                        startPoint = new Point3d(startPoint.X + option.sprDistInXAxis, startPoint.Y, 0);
                        matrix[i, j] = blockReference;                      
                    }
                    // Reset X to the wall offset and move up one row. After the last row,
                    // startPoint sits one row beyond the grid and is not used again.
                    startPoint = new Point3d(minX + option.DistFromWallInXdirection, startPoint.Y+option.sprDistinYAxis, 0);
                }               

                //add dimension
                foreach (ObjectId objId in AddDimensionToSprinkler(tr, option, doc, sprinkler, objIdCollection))
                {
                    // Dimension ids are appended after all block ids, so the returned collection
                    // holds every entity that Erase must remove.
                    objIdCollection.Add(objId);
                }

                doc.Database.TransactionManager.QueueForGraphicsFlush();
                doc.Editor.Regen();
                doc.Editor.UpdateScreen();

                // Without this commit, disposing the transaction would abort it and discard every
                // block and dimension added above.
                tr.Commit();
                return objIdCollection;
            }
        }

        /// <summary>
        /// Returns the ids of the dimensions it creates through DimensionCls.Draw. They are drawn
        /// inside the caller's transaction tr, so they commit or abort together with the blocks.
        /// One sprinkler is dimensioned to the room walls; several are dimensioned from the first
        /// sprinkler to its neighbours in X and Y. An empty collection yields no dimensions.
        /// </summary>
        private static ObjectIdCollection AddDimensionToSprinkler(Transaction tr, LayoutOptions option, Autodesk.AutoCAD.ApplicationServices.Document doc, Sprinkler sprinkler, ObjectIdCollection objIdCollection)
        {
            try
            {
                // Working copy, so removing the first id below leaves the caller's collection
                // unchanged.
                ObjectIdCollection objects = new ObjectIdCollection();
                foreach (ObjectId id in objIdCollection)
                {
                    objects.Add(id);
                }
                string textA = string.Empty;
                string textB = string.Empty;

                Point3d endPointA = Point3d.Origin;
                Point3d endPointB = Point3d.Origin;
                ObjectIdCollection dimensionIDs = new ObjectIdCollection();

                // Both labels start as the option's spacing. For Feet, each value is divided by 12
                // and given a foot mark, so 120 becomes 10'. Any other unit leaves both labels
                // empty.
                switch (sprinkler.Unit)
                {
                    case Unit.Meters:
                        textA = $"{Math.Round(option.sprDistInXAxis, 2)}";
                        textB = $"{Math.Round(option.sprDistinYAxis, 2)}";

                        break;

                    case Unit.Feet:
                        textA = $"{Math.Round(option.sprDistInXAxis/12, 2)}\'";
                        textB = $"{Math.Round(option.sprDistinYAxis/12, 2)}\'";
                        break;
                }
                if (objects.Count == 1)
                {
                    //Fetch 1st sprinkler dist from wall 
                    Polyline roomRegionField = DrawRoom(sprinkler.LayoutAreaPoints, doc);

                    BlockReference source = (BlockReference)tr.GetObject(objects[0], OpenMode.ForRead);
                    List<Point3d> nearestPointsList = new List<Point3d>();

                    // Each room edge becomes a Line and is projected with extend set to true, so
                    // the closest point lies on the edge's infinite line. A vertical edge gives a
                    // point level with the sprinkler; a horizontal edge gives one directly above
                    // or below it.
                    for (int i = 0; i < roomRegionField.NumberOfVertices; i++)
                    {
                        LineSegment3d lineSegDraw = roomRegionField.GetLineSegmentAt(i);
                        Autodesk.AutoCAD.DatabaseServices.Line line = new Autodesk.AutoCAD.DatabaseServices.Line(lineSegDraw.StartPoint, lineSegDraw.EndPoint);

                        Point3d nearestPoint = line.GetClosestPointTo(source.Position, true);
                        nearestPointsList.Add(nearestPoint);
                    }

                    // Example: room (0,0)-(10,8) with a sprinkler at (2,3) gives nearest points
                    // (0,3), (2,8), (10,3) and (2,0). The largest Y gain is 5 at (2,8), which
                    // becomes pointA; the largest X gain is 8 at (10,3), which becomes pointB. The
                    // dimensions therefore run to the top and right walls.
                    double maxDifferenceY = double.MinValue;
                    double maxDifferenceX = double.MinValue;
                    Point3d pointA = new Point3d();
                    Point3d pointB = new Point3d();

                    foreach (Point3d point in nearestPointsList)
                    {
                        // Differences are rounded to three decimals before comparing. On a tie,
                        // the first point in edge order is kept.
                        double difference = Math.Round(point.Y - source.Position.Y, 3);
                        if (difference > maxDifferenceY)
                        {
                            maxDifferenceY = difference;
                            pointA = point;
                        }
                    }

                    foreach (Point3d point in nearestPointsList)
                    {
                        double difference = Math.Round(point.X - source.Position.X, 3);
                        if (difference > maxDifferenceX)
                        {
                            maxDifferenceX = difference;
                            pointB = point;
                        }
                    }

                    // The labels are replaced by the wall distances: textA carries the X distance
                    // and textB the Y distance, converted the same way as the spacing labels.
                    switch (sprinkler.Unit)
                    {
                        case Unit.Meters:
                            textA = $"{Math.Round(maxDifferenceX, 2)}";
                            textB = $"{Math.Round(maxDifferenceY, 2)}";
                            break;

                        case Unit.Feet:
                            textA = $"{Math.Round(maxDifferenceX/ 12, 2)}\'";
                            textB = $"{Math.Round(maxDifferenceY/ 12, 2)}\'";
                            break;
                    }
                    // A point equal to the origin counts as not found, and no dimension is drawn
                    // toward it. The label sits midway along the horizontal run, at the
                    // sprinkler's height.
                    if (pointB != Point3d.Origin)
                    {
                        Point3d textPosition = new Point3d((source.Position.X + pointB.X) / 2, source.Position.Y, 0);
                        dimensionIDs.Add(DimensionCls.Draw(doc, tr, source.Position, pointB, textPosition, textA, doc.Database.Dimstyle));
                    }
                    if (pointA != Point3d.Origin)
                    {
                        Point3d textPosition = new Point3d(source.Position.X, (source.Position.Y + pointA.Y) / 2, 0);
                        dimensionIDs.Add(DimensionCls.Draw(doc, tr, source.Position, pointA, textPosition, textB, doc.Database.Dimstyle));
                    }
                }

                // With several sprinklers, the first id is the anchor. It is removed from the
                // working copy so it is never matched against itself.
                if (objects.Count > 1)
                {
                    // Fetch 1st sprinkler dist between sprinklers
                    BlockReference sPrinkler = (BlockReference)tr.GetObject(objects[0], OpenMode.ForRead);

                    objects.Remove(objects[0]);
                    foreach (ObjectId objectId in objects)
                    {
                        // The first sprinkler on the anchor's row whose X gap, rounded to three
                        // decimals, is within the X spacing becomes endPointA. In Draw's order
                        // this is the next sprinkler to the right.
                        BlockReference sourcePointA = (BlockReference)tr.GetObject(objectId, OpenMode.ForRead);

                        // Check if sprinkler found at required distance
                        if (Math.Abs(Math.Round(sPrinkler.Position.X - sourcePointA.Position.X, 3)) <= Math.Round(option.sprDistInXAxis, 3))
                        {
                            // After confirming Y for sprinklers in same line , find the required pendent point on X axis 
                            if (Math.Round(sPrinkler.Position.Y, 3) == Math.Round(sourcePointA.Position.Y, 3))
                            {
                                endPointA = sourcePointA.Position;
                                break;
                            }
                        }
                    }
                    foreach (ObjectId objectId in objects)
                    {
                        // In the same way, the first sprinkler in the anchor's column within the Y
                        // spacing becomes endPointB, the one directly above. With a single row
                        // nothing matches, endPointB stays at the origin, and no vertical
                        // dimension is drawn.
                        BlockReference sourcePointB = (BlockReference)tr.GetObject(objectId, OpenMode.ForRead);

                        // Check if sprinkler found at required distance
                        if (Math.Abs(Math.Round(sPrinkler.Position.Y - sourcePointB.Position.Y, 3)) <= Math.Round(option.sprDistinYAxis, 3))
                        {
                            // After confirming X for sprinklers in same line , find the required pendent point on Y axis 
                            if (Math.Round(sPrinkler.Position.X, 3) == Math.Round(sourcePointB.Position.X, 3))
                            {
                                endPointB = sourcePointB.Position;
                                break;
                            }
                        }
                    }
                    // Dimension
                    if (endPointA != Point3d.Origin)
                    {
                        // Horizontal spacing dimension labelled with textA, with its text centred
                        // between the two sprinklers.
                        Point3d textPosition = new Point3d((sPrinkler.Position.X + endPointA.X) / 2, sPrinkler.Position.Y, 0);
                        dimensionIDs.Add(DimensionCls.Draw(doc, tr, sPrinkler.Position, endPointA, textPosition, textA, doc.Database.Dimstyle));
                    }
                    if (endPointB != Point3d.Origin)
                    {
                        // Vertical spacing dimension labelled with textB, with its text centred on
                        // the anchor's X.
                        Point3d textPosition = new Point3d(sPrinkler.Position.X, (sPrinkler.Position.Y + endPointB.Y) / 2, 0);
                        dimensionIDs.Add(DimensionCls.Draw(doc, tr, sPrinkler.Position, endPointB, textPosition, textB, doc.Database.Dimstyle));
                    }
                }
                return dimensionIDs;
            }
            catch (Exception)
            {
                throw;
            }

        }      

        /// <summary>
        /// Builds a closed rectangle using the first and last layout points as opposite corners,
        /// with vertices in the order A, (A.X,B.Y), B, (B.X,A.Y). The polyline is returned without
        /// being appended to the current space, and only its X and Y are used.
        /// </summary>
        private static Polyline DrawRoom(List<Point3d> layoutAreaPoints, Autodesk.AutoCAD.ApplicationServices.Document doc)
        {
            using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                BlockTableRecord currentSpace = (BlockTableRecord)tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite);

                Point3d A = layoutAreaPoints.First();
                Point3d B = layoutAreaPoints.Last();
                Point3d C = new Point3d(A.X, B.Y, 0);
                Point3d D = new Point3d(B.X, A.Y, 0);

                Polyline polyline1 = new Polyline();
                polyline1.AddVertexAt(0, new Point2d(A.X, A.Y), 0, 0, 0);
                polyline1.AddVertexAt(1, new Point2d(C.X, C.Y), 0, 0, 0);
                polyline1.AddVertexAt(2, new Point2d(B.X, B.Y), 0, 0, 0);
                polyline1.AddVertexAt(3, new Point2d(D.X, D.Y), 0, 0, 0);
                polyline1.Closed = true;
                tr.Commit();
                return polyline1;
            }
            
        }
        /// <summary>
        /// Opens each id for write and erases it only if it is a block reference or an aligned
        /// dimension; entities of any other type stay in place. The collection is cleared after the
        /// commit, so the caller's instance is left empty and can take the next placement.
        /// </summary>
        public static void Erase(Autodesk.AutoCAD.ApplicationServices.Document doc, ObjectIdCollection previousObjectIds)
        {
            using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                // An empty collection still regenerates the display and commits an empty
                // transaction.
                if (previousObjectIds.Count > 0)
                {
                    foreach (ObjectId objId in previousObjectIds)
                    {
                        Entity entity = (Entity)tr.GetObject(objId, OpenMode.ForWrite);

                        if (entity is BlockReference blockRef)
                        {
                            blockRef.Erase();
                        }
                        else if (entity is AlignedDimension alignedDim)
                        {
                            alignedDim.Erase();
                        }
                    }
                }

                doc.Database.TransactionManager.QueueForGraphicsFlush();
                doc.Editor.Regen();
                doc.Editor.UpdateScreen();

                tr.Commit();
                previousObjectIds.Clear();
            }
        }


    }
}

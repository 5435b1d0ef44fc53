/*
 * Builds the dynamic block for a connection where one pipe crosses another. GetBlock fetches the
 * block and places it at the single intersection of the two pipe lines. It then scales the block
 * by the host pipe's width, turns it to the host pipe's angle, and widens its distance parameters
 * in proportion to the scale. Each GetBlock call fetches and builds a new block reference.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Linq;

namespace PipeApp
{
    internal class Nipple : IConnection
    {
        public IPipe InsertOnPipe { get; }
        public IPipe CrossingPipe { get; }

        private BlockReference _blk;

        public Nipple(IPipe insertOnPipe, IPipe crossingPipe)
        {
            InsertOnPipe = insertOnPipe;
            CrossingPipe = crossingPipe;

        }

        /// <summary>
        /// Exactly one intersection is required. Parallel, non-touching or overlapping lines throw.
        /// </summary>
        private Point3d FindInsertionPoint(IPipe insertOnPipe, IPipe crossingPipe)
        {
            var intersectionPoints = new Point3dCollection();
            insertOnPipe.PipeLine.IntersectWith(crossingPipe.PipeLine, Intersect.OnBothOperands, intersectionPoints, IntPtr.Zero, IntPtr.Zero);

            if (intersectionPoints.Count != 1)
                throw new Exception("The two pipes don't collide error in Finding Intersection");

            return intersectionPoints[0];
        }

        /// <summary>
        /// 1. adjust block scale using insertOn properties
        /// 2. change Rotation to the angle of the insert on pipe
        /// 3. changing dynamic distance properties relative to the block scale
        /// </summary>
        /// <param name="blk"></param>
        /// <param name="insertOnPipe"></param>
        /// <param name="crossingPipe"></param>
        /// <returns></returns>
        private BlockReference AdjustBlock(BlockReference blk, IPipe insertOnPipe, IPipe crossingPipe)
        {
            var blockSize = insertOnPipe.Width;

            if (blockSize == 0) blockSize = 1;

            // Example: width 2 gives a scale of 76 in mm and 3 otherwise.
            blockSize *= InputData.Unit == PelnoFen.Enums.Unit.mm ? 38 : 1.5;

            blk.ScaleFactors = new Scale3d(blockSize);

            blk.Rotation = insertOnPipe.PipeLine.Angle;
            // This runs after scaling because the opening distance is read from the new X scale
            // factor.
            blk = AdjustOpening(blk, crossingPipe);

            blk.Layer = "NSVConnections";
            return blk;
        }

        private BlockReference AdjustOpening(BlockReference blk, IPipe crossingPipe)
        {
            // A reference that is not dynamic throws, since only dynamic blocks carry the distance
            // properties set below.
            if (!blk.IsDynamicBlock)
                throw new Exception("Dynamic block not found");

            foreach (DynamicBlockReferenceProperty property in blk.DynamicBlockReferencePropertyCollection)
            {
                // Every property whose name contains "Dist" is set to 1.5 times the X scale, for
                // example 114 for a scale of 76.
                if (property.PropertyName.Contains("Dist"))
                {
                    property.Value = blk.ScaleFactors.X * 1.5;
                }
            }

            return blk;
        }

        public BlockReference GetBlock()
        {
            _blk = BlockFetcher.FetchBlock("Nipple");
            _blk.Position = FindInsertionPoint(InsertOnPipe, CrossingPipe);
            _blk = AdjustBlock(_blk, InsertOnPipe, CrossingPipe);
            return _blk;
        }
    }
}

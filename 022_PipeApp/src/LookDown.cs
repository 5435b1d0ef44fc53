/*
 * Builds an elbow block at the pipe end nearest the picked point. It scales the block by pipe
 * width, then rotates it perpendicular to the pipe. If the block geometry crosses the pipe, it
 * turns the block a half turn so it sits clear of the pipe.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen;
using System;

namespace PipeApp
{
    internal class LookDown : ElbowBase
    {
        public LookDown(Point3d pickedPoint, IPipe pipe)
        {
            _pipe = pipe;
            _insertionPoint = FindInsertionPoint(pickedPoint, pipe);
            Blk = BlockFetcher.FetchBlock("ElbowLookDown");

            Blk.Position = _insertionPoint;
            Blk = FixBlock(Blk, _pipe);
            Blk.Layer = "NSVConnections";
        }

        private BlockReference FixBlock(BlockReference block, IPipe pipe)
        {
            var blockSize = pipe.Width;

            // A zero width is treated as 1 so the scale never collapses to zero.
            if (blockSize == 0) blockSize = 1;

            // Example: width 2 gives a scale of 76 in mm and 3 otherwise.
            blockSize *= InputData.Unit == PelnoFen.Enums.Unit.mm ? 38 : 1.5;

            block.ScaleFactors = new Autodesk.AutoCAD.Geometry.Scale3d(blockSize);
            OrientBlock(block, pipe.PipeLine);
            return block;
        }

        private BlockReference OrientBlock(BlockReference block, Line line)
        {
            block.Rotation = line.Angle - Math.PI / 2;
            // A half turn is tried when the first orientation crosses the pipe line. An exception
            // results if the geometry still crosses after that turn.
            if (HasIntersection(block, line))
            {
                block.Rotation += Math.PI;
            }

            if (HasIntersection(block, line))
            {
                throw new ArgumentException("the block cant be oriented proparly");
            }
            return block;
        }

        /// <summary>
        /// Explodes a copy of the block into its component entities, leaving the real reference
        /// intact. Attributes are skipped, and the method reports whether any remaining entity
        /// touches the line.
        /// </summary>
        private bool HasIntersection(BlockReference block, Line line)
        {
            DBObjectCollection blockCollectoin = new DBObjectCollection();

            (block.Clone() as BlockReference).Explode(blockCollectoin);
            foreach (var item in blockCollectoin)
            {
                if (item is not Entity || item is AttributeReference || item is AttributeDefinition)
                    continue;

                Entity blockReferences = (Entity)item;
                Point3dCollection points = new();
                line.IntersectWith(blockReferences, Intersect.OnBothOperands, points, IntPtr.Zero, IntPtr.Zero);

                if (points.Count > 0)
                    return true;
            }

            return false;
        }
        public override BlockReference GetBlock()
        {
            return Blk;
        }
    }
}

/*
 * Base for elbow connections: holds the pipe, insertion point and block reference, and gives
 * subclasses a way to snap a picked point to the nearer pipe end.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace PipeApp
{
    public abstract class ElbowBase : IConnection
    {
        protected IPipe _pipe;
        protected Point3d _insertionPoint;

        public abstract BlockReference GetBlock();

        protected BlockReference Blk { get; set; }

        /// <summary>
        /// Returns the pipe endpoint closest to the picked point. When both distances are equal,
        /// the end point is chosen.
        /// </summary>
        protected Point3d FindInsertionPoint(Point3d selectedPoint, IPipe pipe)
        {
            var startPoint = pipe.PipeLine.StartPoint;
            var endPoint = pipe.PipeLine.EndPoint;

            var startDist = startPoint.DistanceTo(selectedPoint);
            var endDist = endPoint.DistanceTo(selectedPoint);

            return (startDist < endDist ? startPoint : endPoint);
        }
    }
}

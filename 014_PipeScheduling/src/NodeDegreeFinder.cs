/*
 * Counts how many of a fixed set of drawing lines start or end at a given point;
 * NodeAndEdgeCreator stores this count as each node's degree.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System;

namespace PipeScheduling
{
    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.Geometry;

    class NodeDegreeFinder
    {
        Document _document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        Database _database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
        public ObjectIdCollection _pipeIds;

        public NodeDegreeFinder(ObjectIdCollection pipeIds)
        {
            _pipeIds = pipeIds;
        }

        /// <summary>
        /// Uses Point3d.IsEqualTo, which applies the global tolerance. Opens every line on every call.
        /// Throws if no line touches the point.
        /// </summary>
        public int FindDegree(Point3d point)
        {
            int degree = 0;
            using (OpenCloseTransaction tr = _database.TransactionManager.StartOpenCloseTransaction())
            {
                foreach (ObjectId lineId in _pipeIds)
                {
                    Line line = tr.GetObject(lineId, OpenMode.ForRead) as Line;

                    // A line whose two ends both match the point is still counted once, since both
                    // ends are tested before the single increment.
                    if (!line.StartPoint.IsEqualTo(point) && !line.EndPoint.IsEqualTo(point))
                    {
                        continue;
                    }
                    degree++;
                }
                tr.Commit();
            }

            // Zero means no line in the set touches the point, so the call throws instead of
            // returning 0.
            if (degree == 0)
            {
                throw new ArgumentException("Cant process Island nodes" + point.ToString());
            }

            return degree;
        }
    }
}

/*
 * Merges pipe segments that share a direction into one line per direction. GetPipeVectorDict
 * groups the pipes by a normalized direction key from PipeVectorAdapter. The adapter's PipeLine
 * property flips each copied line so it points along that key. JoinPipes then drops the endpoints
 * that two segments share and spans the first and last remaining points with a new SimplePipe.
 * Grouping uses direction only, so parallel segments that do not touch fall into the same group.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;

namespace PipeApp
{
    internal class PipeJoiner
    {
        internal static List<IPipe> JoinPipes(List<IPipe> pipeList)
        {
            List<IPipe> joinedPipes = new List<IPipe>();

            Dictionary<Vector3d, List<PipeVectorAdapter>> pipeVectorDict = GetPipeVectorDict(pipeList);

            foreach (var dictionaryKey in pipeVectorDict.Keys)
            {
                // The joined pipe takes the width of the first pipe added to its group, and the
                // widths of the other pipes are not compared.
                var width = pipeVectorDict[dictionaryKey][0].Pipe.Width;
                var orderedPipeList = pipeVectorDict[dictionaryKey]
                    .Select(pipe=> pipe.PipeLine)
                    .OrderBy((item) => item.StartPoint.DistanceTo(Point3d.Origin)).ToList();

                var allPoints = orderedPipeList.SelectMany((item) => new[] { item.StartPoint, item.EndPoint });

                // An endpoint is kept only if no other endpoint lies within 0.0001 of it, so the
                // joints between touching segments drop out. For example, (0,0)-(1,0) and
                // (1,0)-(3,0) give the points 0, 1, 1, 3 and leave (0,0) and (3,0). A group with
                // one segment keeps both of its ends.
                var innerPipes = allPoints.Where((item) => allPoints.Count((point) => point.IsTheSamePoint(item, 0.0001)) == 1);

                // First and Last follow the origin-distance order set above, and if every endpoint
                // is shared, First throws InvalidOperationException.
                Autodesk.AutoCAD.DatabaseServices.Line joinedPipe = new Autodesk.AutoCAD.DatabaseServices.Line(innerPipes.First(), innerPipes.Last());
                joinedPipes.Add(new SimplePipe(joinedPipe, width));
            }
            return joinedPipes;
        }

        private static Dictionary<Vector3d, List<PipeVectorAdapter>> GetPipeVectorDict(List<IPipe> pipeList)
        {
            Dictionary<Vector3d, List<PipeVectorAdapter>> pipeVectorDict = new Dictionary<Vector3d, List<PipeVectorAdapter>>();

            foreach (IPipe pipe in pipeList)
            {
                PipeVectorAdapter pipeVectorAdapter = new PipeVectorAdapter(pipe);
                // Pipes whose keys compare equal go into the same list, kept in input order.
                if (!pipeVectorDict.ContainsKey(pipeVectorAdapter.Direction))
                {
                    pipeVectorDict[pipeVectorAdapter.Direction] = new List<PipeVectorAdapter>();
                }
                pipeVectorDict[pipeVectorAdapter.Direction].Add(pipeVectorAdapter);
            }
            return pipeVectorDict;
        }

        private class PipeVectorAdapter
        {
            public IPipe Pipe { get; }
            public Vector3d Direction
            {
                get
                {
                    // The vector is turned to a positive X and a Y of ±1 becomes 1, so segments drawn in opposite
                    // directions get the same key, e.g. (-0.71, 0.71) and (0.71, -0.71) both give
                    // (0.71, -0.71).
                    Vector3d pipeVector = Pipe.PipeLine.StartPoint.GetVectorTo(Pipe.PipeLine.EndPoint).GetNormal();

                    double x = Math.Abs(Math.Round(pipeVector.X, 2));
                    double y = Math.Round(pipeVector.X < 0 ? -pipeVector.Y : pipeVector.Y, 2);

                    // For a vertical line X is 0, so (0,1) and (0,-1) both end up as (0,1), and Z
                    // is passed through without rounding or flipping.
                    y = Math.Abs(y) == 1 ? 1 : y;
                    _pipeDirection = new Vector3d(x, y, pipeVector.Z);

                    return _pipeDirection;
                }
            }
            /// <summary>
            /// Holds the last key computed by the Direction getter.
            /// </summary>
            protected Vector3d _pipeDirection;

            public Autodesk.AutoCAD.DatabaseServices.Line PipeLine
            {
                get
                {
                    // The method works on a clone, so swapping the endpoints below leaves the
                    // pipe's own line unchanged.
                    Autodesk.AutoCAD.DatabaseServices.Line pipeLine = Pipe.PipeLine.Clone() as Autodesk.AutoCAD.DatabaseServices.Line;

                    Point3d startPoint = pipeLine.StartPoint;
                    Vector3d pipeVector = startPoint.GetVectorTo(pipeLine.EndPoint);


                    // A positive dot product means the line already points along the direction
                    // key. Otherwise the clone's ends are swapped so that every line in a group
                    // runs the same way before sorting.
                    if (pipeVector.DotProduct(this.Direction) > 0)
                    {
                        return pipeLine;
                    }

                    pipeLine.StartPoint = pipeLine.EndPoint;
                    pipeLine.EndPoint = startPoint;

                    return pipeLine;
                    
                }
            }
            public PipeVectorAdapter(IPipe pipe)
            {
                Pipe = pipe;
            }
        }
    }
}

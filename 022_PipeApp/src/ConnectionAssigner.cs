/*
 * Works out which pipes at a junction form the main run and which branch off. For tees and crosses
 * it joins the junction's pipe segments with PipeJoiner. It then orders the result as (first,
 * second), either automatically or by asking the user through MainLinePrompt to pick the main
 * pipe. The picking loops repeat until the chosen point lies on a candidate pipe. Cancelling the
 * prompt throws, which is the only other way out.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using System;
using System.Collections.Generic;

namespace PipeApp
{
    internal class ConnectionAssigner
    {
        private List<IPipe> _pipeList;
        private Point3d _pickedPoint;
        private bool _isUp;

        public ConnectionAssigner(List<IPipe> pipeList, Point3d pickedPoint, bool isUp)
        {
            _pipeList = pipeList;
            _pickedPoint = pickedPoint;
            _isUp = isUp;
        }

        /// <summary>
        /// With two pipes at a junction, the first in the list is taken as the pipe to use.
        /// </summary>
        public IPipe TwoWays()
        {
            return _pipeList[0];
        }

        /// <summary>
        /// On later calls the joined piece that matches the side pipe comes first. On the first
        /// call the user's pick decides the order, and picking the side pipe returns it alone with
        /// a null second pipe.
        /// </summary>
        public (IPipe firstP, IPipe? secondP) ThreeWay(bool isFirstTime)
        {
            // Both of these run before the branch, so the exception from the side-pipe search can
            // occur on either path.
            var pipeOnSide = FindPerpLineOnThreeways();
            var pipes = PipeJoiner.JoinPipes(_pipeList);
            if (!isFirstTime)
            {

                // Two lines count as the same pipe when their endpoints match in either direction.
                if ((pipeOnSide.PipeLine.StartPoint == pipes[0].PipeLine.StartPoint && pipeOnSide.PipeLine.EndPoint == pipes[0].PipeLine.EndPoint) || (pipeOnSide.PipeLine.StartPoint == pipes[0].PipeLine.EndPoint && pipeOnSide.PipeLine.EndPoint == pipes[0].PipeLine.StartPoint))
                {
                    return (pipes[0], pipes[1]);
                }
                else
                {
                    return (pipes[1], pipes[0]);
                }
            }
            else
            {
                Point3d seletedPoint;
                do
                {
                    // Prompt returns the midpoint of the picked pipe, or the origin, and this
                    // point is tested against each candidate line.
                    seletedPoint = MainLinePrompt.Prompt();
                    if (Check.IsPointOnLine(seletedPoint, pipeOnSide.PipeLine)) return (pipeOnSide, null);

                    if (Check.IsPointOnLine(seletedPoint, pipes[0].PipeLine))
                    {
                        return (pipes[0], pipes[1]);
                    }
                    else if (Check.IsPointOnLine(seletedPoint, pipes[1].PipeLine))
                    {
                        return (pipes[1], pipes[0]);
                    }
                } while (true);
            }
        }

        /// <summary>
        /// Finds the perpendicular line on 3ways
        /// </summary>
        private IPipe FindPerpLineOnThreeways()
        {
            // A pipe qualifies when no other pipe in the list lies within about 8 degrees of its
            // direction. The first pipe that qualifies is returned.
            foreach (var pipe in _pipeList)
            {
                Line curLine = pipe.PipeLine;
                bool isPerpendicular = true;

                foreach (var pipe2 in _pipeList)
                {
                    Line pipeLine = pipe2.PipeLine;
                    if (!Check.AreTheSameLine(curLine, pipeLine) && AreNotCollinear(curLine, pipeLine) == false)
                    {
                        isPerpendicular = false;
                        break;
                    }
                }

                if (isPerpendicular)
                    return pipe;
            }

            throw new Exception("couldn't find the perpendicular line");
        }

        /// <summary>
        /// Compares unit direction vectors. An absolute dot product below 0.99, an angle of roughly
        /// 8 to 172 degrees, means the lines are not collinear. Opposite directions therefore count
        /// as collinear too.
        /// </summary>
        public static bool AreNotCollinear(Line line1, Line line2)
        {
            Vector3d dir1 = line1.StartPoint.GetVectorTo(line1.EndPoint).GetNormal();
            Vector3d dir2 = line2.StartPoint.GetVectorTo(line2.EndPoint).GetNormal();

            return Math.Abs(dir1.DotProduct(dir2)) < 0.99;
        }

        /// <summary>
        /// Requires the joined pieces to number exactly two. After the first call the join order is
        /// returned unchanged, while on the first call the piece the user picks goes first.
        /// </summary>
        public (IPipe firstP, IPipe? secondP) FourWays(bool isFirstTime)
        {
            var pipePieces = PipeJoiner.JoinPipes(_pipeList);

            if (pipePieces.Count != 2) throw new Exception("unable to join Pipes");

            if (!isFirstTime)
            {
                return (pipePieces[0], pipePieces[1]);
            }

            Point3d seletedPoint;
            do
            {
                seletedPoint = MainLinePrompt.Prompt();
                if (Check.IsPointOnLine(seletedPoint, pipePieces[0].PipeLine))
                {
                    return (pipePieces[0], pipePieces[1]);
                }
                else if (Check.IsPointOnLine(seletedPoint, pipePieces[1].PipeLine))
                {
                    return (pipePieces[1], pipePieces[0]);
                }
            } while (true);
        }
    }
}

/*
 * Chooses the fitting to place at a picked riser point from how many pipes meet there and how they
 * are arranged. One pipe, two pipes that do not form a three-way, or pipes running straight or at
 * a corner give a LookDown. A three-way gives a LookDown or a Nipple, depending on whether
 * ConnectionAssigner returns a second pipe, and a four-way gives a Nipple. GetBlock repeats the
 * same decisions; when it creates a Nipple block, it also trims the pipes under it through
 * PipeTrimer.TrimInsideRiser.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;

namespace PipeApp
{
    internal class RiserNipple : IConnection
    {
        private Point3d _pickedPoint;
        private List<IPipe> _pipeList;
        ConnectionAssigner _connectionAssigner;

        public RiserNipple(Point3d pickedPoint, List<IPipe> pipeList, bool isFirstTime)
        {
            _pickedPoint = pickedPoint;
            _pipeList = pipeList;

            // One assigner is built per instance and shared by GetConnection and GetBlock.
            _connectionAssigner = new ConnectionAssigner(_pipeList, _pickedPoint, true);

            this.isFirstTime = isFirstTime;
        }

        /// <summary>
        /// Passed to the assigner's ThreeWay and FourWays calls.
        /// </summary>
        public bool isFirstTime { get; private set; }

        /// <summary>
        /// Checks run in order. Two pipes take the two-way branch unless one ends partway along the
        /// other, which is a tee (a three-way).
        /// </summary>
        public IConnection GetConnection()
        {
            if (_pipeList.Count == 1) //Just LookDown
            {
                var LookDown = new LookDown(_pickedPoint, _pipeList[0]);
                return LookDown;
            }
            else if ((_pipeList.Count == 2 && !PipeDirectionAnalyser.IsThreeWay(_pipeList)) || PipeDirectionAnalyser.IsTwoWaysStraight(_pipeList) || PipeDirectionAnalyser.IsCorner(_pipeList))
            {
                var LookDown = new LookDown(_pickedPoint, _connectionAssigner.TwoWays());
                return LookDown;
            }
            else if (PipeDirectionAnalyser.IsThreeWay(_pipeList))
            {
                var res = _connectionAssigner.ThreeWay(isFirstTime);
                if (res.secondP is null)
                {
                    var LookDown = new LookDown(_pickedPoint, res.firstP);
                    return LookDown;
                }
                else
                {
                    var Nipple = new Nipple(res.secondP, res.firstP);
                    return Nipple;
                }
            }
            else if (PipeDirectionAnalyser.IsFourWay(_pipeList))
            {
                var res = _connectionAssigner.FourWays(isFirstTime);
                var Nipple = new Nipple(res.secondP, res.firstP);
                return Nipple;
            }
            else
            {
                // Reached when the pipes match none of the patterns checked above.
                throw new Exception("No more than 1 intersection is allowed");
            }
        }

        /// <summary>
        /// Uses the same branch order as GetConnection, so any change to one set of conditions must
        /// be made in both to keep the connection and the block in agreement.
        /// </summary>
        public BlockReference GetBlock()
        {
            if (_pipeList.Count == 1) //Just LookDown
            {
                var LookDown = new LookDown(_pickedPoint, _pipeList[0]);
                return LookDown.GetBlock();
            }
            else if ((_pipeList.Count == 2 && !PipeDirectionAnalyser.IsThreeWay(_pipeList)) || PipeDirectionAnalyser.IsTwoWaysStraight(_pipeList) || PipeDirectionAnalyser.IsCorner(_pipeList))
            {
                var LookDown = new LookDown(_pickedPoint, _connectionAssigner.TwoWays());
                return LookDown.GetBlock();
            }
            else if (PipeDirectionAnalyser.IsThreeWay(_pipeList))
            {
                var res = _connectionAssigner.ThreeWay(isFirstTime);
                if (res.secondP is null)
                {
                    var LookDown = new LookDown(_pickedPoint, res.firstP);
                    return LookDown.GetBlock();
                }
                else
                {
                    var Nipple = new Nipple(res.secondP, res.firstP);
                    var block = Nipple.GetBlock();
                    // The second pipe's line sets the selection window and the nipple block sets
                    // the outline. No pipe is protected from trimming here.
                    PipeTrimer.TrimInsideRiser(res.secondP.PipeLine, block);
                    return block;
                }
            }
            else if (PipeDirectionAnalyser.IsFourWay(_pipeList))
            {
                var res = _connectionAssigner.FourWays(isFirstTime);
                var Nipple = new Nipple(res.secondP, res.firstP);
                var block = Nipple.GetBlock();
                PipeTrimer.TrimInsideRiser(res.secondP.PipeLine, block);
                return block;
            }
            else
            {
                throw new Exception("No more than 1 intersection is allowed");
            }
        }
    }
}

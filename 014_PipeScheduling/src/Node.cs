using Autodesk.AutoCAD.Geometry;
using System;

namespace PipeScheduling
{
    /// <summary>
    /// A graph vertex at a pipe end point. Two nodes are equal when their points lie within
    /// Tolerance.Global.EqualPoint of each other.
    /// </summary>
    internal class Node : IEquatable<Node>, IComparable<Node>
    {
        internal Point3d Point { get; set; }

        internal int Degree { get; set; }

        internal ConnectionType Type { get; set; }
        internal int Level { get => _level; set => _level = value; }
        internal int NumberOfFeededSprinkler { get => _numberOfFeededSprinklers; set => _numberOfFeededSprinklers = value; }

        /// <summary>
        /// Defaults to 1. The scheduler resets it to 1 for sprinklers and to 0 for everything else
        /// before counting.
        /// </summary>
        private int _numberOfFeededSprinklers = 1;
        /// <summary>
        /// -1 marks a node as not yet leveled, and IsGraphLeveled checks for that value.
        /// </summary>
        private int _level = -1;
        internal int testShit = 1;

        internal Node(Point3d point)
        {
            Point = point;
        }

        internal Node(Point3d point, int degree)
        {
            Point = point;
            Degree = degree;
        }

        public static bool operator ==(Node node1, Node node2)
        {
            // The non-short-circuit & is fine here because both operands are plain null checks.
            if (node1 is null & node2 is null)
            {
                return true;
            }

            if (node1 is null || node2 is null)
            {
                return false;
            }

            return Math.Abs(node1.Point.DistanceTo(node2.Point)) < Tolerance.Global.EqualPoint;
        }

        public static bool operator !=(Node node1, Node node2)
        {
            return !(node1 == node2);
        }

        public bool Equals(Node other)
        {
            return other == this;
        }

        public override bool Equals(object other)
        {
            return other is Node n && this == n;
        }

        /// <summary>
        /// Returns 1 for coincident points and 0 otherwise, so this does not give a consistent sort
        /// order.
        /// </summary>
        public int CompareTo(Node other)
        {
            if (Autodesk.AutoCAD.Geometry.Tolerance.Global.EqualPoint > Math.Abs(Point.DistanceTo(other.Point)))
            {
                return 1;
            }
            return 0;
        }

        /// <summary>
        /// Nodes equal within the tolerance must share a hash, and any rounding of the coordinates
        /// would part two such points that straddle a rounding step, so every node shares one:
        /// hashed lookups (the graph's vertex dictionary, the levels in TreeUtils) then go by ==.
        /// </summary>
        public override int GetHashCode()
        {
            return 0;
        }

        public override string ToString()
        {
            return Point.ToString();
        }
    }

    internal enum ConnectionType
    {
        None,
        Elbow,
        Sprinkler,
        TeeStraight,
        TeeAngled,
        FourWay
    }
}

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
        /// Only X and Y feed the hash, so nodes that differ only in Z share a bucket.
        /// </summary>
        public override int GetHashCode()
        {
            return (((17 * 23) + Math.Round(Point.X, 3).GetHashCode()) * 23) + Math.Round(Point.Y, 3).GetHashCode();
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

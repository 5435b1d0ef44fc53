using QuikGraph;
using System;

namespace PipeScheduling
{
    using System.Linq;
    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.EditorInput;
    using Autodesk.AutoCAD.Geometry;
    using Autodesk.AutoCAD.Runtime;
    using PelnoFen;
    using NSVLibUtils;
    using QuikGraph.Algorithms;
    using QuikGraph.Algorithms.ConnectedComponents;

    /// <summary>
    /// Geometry and graph helpers used during the pipe scheduling command.
    /// </summary>
    static class LocalUtils
    {

        /// <summary>
        /// Rounds a 3D point to given decimal place
        /// </summary>
        /// <param name="inputPoint">The 3D point which needs to be rounded off</param>
        /// <param name="decPlace">number of decimal places - default value is 2</param>
        /// <returns>3D point with rounded coordinates</returns>
        public static Point3d RoundPoint(Point3d inputPoint, int decPlace = 2)
        {
            return new(Math.Round(inputPoint.X, decPlace), Math.Round(inputPoint.Y, decPlace), Math.Round(inputPoint.Z, decPlace));
        }



        /// <summary>
        /// Node equality is tolerance-based, so a picked point slightly off a pipe end still
        /// matches.
        /// </summary>
        internal static bool IsPointOnGraph(UndirectedGraph<Node, PipeData> graph, Point3d startPoint)
        {
            return graph.Vertices.Contains(new Node(startPoint));

        }
    }
}

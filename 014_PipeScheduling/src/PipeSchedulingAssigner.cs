/*
 * Runs pipe scheduling for a drawing. It collects lines on the two hydraulic layers, builds a
 * graph of them, asks for a water supply point and keeps the connected piece containing it. That
 * piece must pass the vertex/edge count test for a tree. Its nodes are then typed as sprinkler or
 * elbow, and PipeSchedualing sizes each pipe from the supply node outward and writes the size onto
 * the lines.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using PelnoFen;
using PelnoFen.Enums;
using QuikGraph;
using System.Collections.Generic;
using System.Linq;

namespace PipeScheduling
{
    public class PipeSchedulingAssigner
    {

        public ObjectIdCollection PipeIDs { get; internal set; }

        /// <summary>
        /// This function initializes the pipe scheduling program
        /// </summary>
        public void Init()
        {
            // Sets the global tolerance used by Node equality and Point3d.IsEqualTo, so points
            // closer than 0.1 count as the same node.
            Tolerance.Global = new Tolerance(0.0001, 0.1);

            var doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;

            // First get a selection of those pipes that have been selected for pipe scheduling
            string visibles = NSVLayers.Hydraulic_Before.ToString() + "," + NSVLayers.Hydraulic_After.ToString();
            // The comma-separated layer names act as alternatives, so lines on either layer match.
            SelectionFilter visiblepipeFilter = new(new[]
            {
                new TypedValue((int)DxfCode.Start, "LINE"),
                new TypedValue((int)DxfCode.LayerName, visibles)
            });

            PromptSelectionResult selection = ed.SelectAll(visiblepipeFilter);
            // The method also ends here when no line matches the filter.
            if (selection.Status != PromptStatus.OK)
                return;

            //Get this selection into an objectIdCollection
            NodeAndEdgeCreator nodeAndEdgeCreator = new(new ObjectIdCollection(selection.Value.GetObjectIds()));

            UndirectedGraph<Node, PipeData> totalGraph = new();
            totalGraph.AddVertexRange(nodeAndEdgeCreator.TotalNodes);
            totalGraph.AddEdgeRange(nodeAndEdgeCreator.TotalEdge);

            IEnumerable<UndirectedGraph<Node, PipeData>> islandGraphs = IslandGraphs.GetIslandGraph(totalGraph);

            //Find the Starting point to eventually part of the graph
            PromptPointResult startingPointResult = ed.GetPoint("Select water supply");
            if (startingPointResult.Status != PromptStatus.OK)
                return;

            Point3d startPoint = startingPointResult.Value;

            var correctGraph = (UndirectedGraph<Node, PipeData>)null;

            foreach (var nodes in islandGraphs)
            {
                // If several islands contain the point, the last one checked is kept.
                if (LocalUtils.IsPointOnGraph(nodes, startPoint))
                {
                    correctGraph = nodes;
                }
            }

            if (correctGraph == null)
            {
                ed.WriteMessage("\nERROR: selected Point not on a pipe system !");
                return;
            }

            if (IsCyclic(correctGraph))
            {
                ed.WriteMessage("\nERROR: pipe scheduling only works for tree pipe systems!");

                return;
            }

            // PipeIDs records only the lines of the chosen island.
            PipeIDs = new(correctGraph.Edges.Select(item => item.LineObjID).ToArray());

            NodeTypeAssigner nodeTypeAssigner = new(correctGraph);
            nodeTypeAssigner.Initialize();


            // This uses the same tolerance as the island check, so it finds the supply node in the
            // chosen island.
            Node startNodeFound = correctGraph.Vertices.First(node => node.Point.IsEqualTo(startPoint));
            
            PipeSchedualing pipeScheduling = new(correctGraph, startNodeFound);
            pipeScheduling.Initialize();
        }

        private bool IsCyclic(UndirectedGraph<Node, PipeData> graph)
        {
            // This is the same test as GraphValidator.IsCyclic: a connected tree has exactly one
            // more vertex than edges.
            if (graph.VertexCount - (1) == graph.EdgeCount)
                return false;
            else return true;
        }
    }
}

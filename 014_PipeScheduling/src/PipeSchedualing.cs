/*
 * Sizes every pipe in a tree of pipes from a chosen root. Each node first gets a sprinkler count
 * of one or zero by its type, and the counts are then summed from the deepest level up to the
 * root. Each edge takes its size from the count on its deeper end, and the size is written to its
 * drawing line. The steps must run in this order, since sizing reads the levels and totals the
 * earlier steps fill in.
 */
namespace PipeScheduling
{
    using Autodesk.AutoCAD.ApplicationServices.Core;
    using Autodesk.AutoCAD.DatabaseServices;
    using QuikGraph;
    using System;
    using System.Linq;

    class PipeSchedualing
    {
        UndirectedGraph<Node, PipeData> PipeGraph { get; }

        internal Node RootNode { get; set; }

        internal PipeSchedualing(UndirectedGraph<Node, PipeData> pipeGraph, Node rootNode)
        {
            PipeGraph = pipeGraph;
            RootNode = rootNode;
        }

        internal void Initialize()
        {
            var validator = new GraphValidator(PipeGraph);

            // Rejects the graph when IsCyclic's count test fails, before any node or drawing data
            // is changed.
            if (!validator.Validate()) {
                throw new Exception("Not supported graph");
            }

            DetermineInitialNOFS(PipeGraph);
            DetermineFeedingSprinklers(PipeGraph);
            DeterminePipeSizes(PipeGraph);
        }

        private void DeterminePipeSizes(UndirectedGraph<Node, PipeData> pipeGraph)
        {
            using (Transaction transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                foreach (var pipe in pipeGraph.Edges)
                {
                    pipe.InitializePipeSize(pipeGraph);
                    pipe.SetPipeXdata(transaction);
                }
                // Without the commit, the xdata written for each line is discarded when the
                // transaction is disposed.
                transaction.Commit();
            }
        }

        private void DetermineInitialNOFS(UndirectedGraph<Node, PipeData> pipeGraph)
        {
            foreach (var vertex in pipeGraph.Vertices)
            {
                if (vertex.Type == ConnectionType.Sprinkler) {
                    vertex.NumberOfFeededSprinkler = 1;
                    continue;
                }

                vertex.NumberOfFeededSprinkler = 0;
            }
        }

        /// <summary>
        /// fills the Nofs field in all Nodes of graph. Nofs says: How Many sprinklers this node is feeding ? 
        /// </summary>
        /// <param name="pipeGraph">The graph with PipeData(Edge) and the actual Node Objects</param>
        private void DetermineFeedingSprinklers(UndirectedGraph<Node, PipeData> pipeGraph)
        {
            Application.DocumentManager.MdiActiveDocument.Database.Pdmode = 34;

            var nodesWithLevels = TreeUtils.AssignLevels(pipeGraph, RootNode);
            var keys = nodesWithLevels.Keys.ToList();
            // Levels are visited deepest first, so a node's total is complete before it is added
            // to its parent. With root R, tee T at level 1 and sprinklers S1 and S2 at level 2, T
            // gets 0+1+1=2 and then R gets 2.
            keys.Sort();
            keys.Reverse();

            foreach (var item in keys)
            {
                var nodes = nodesWithLevels[item];
                foreach (var node in nodes)
                {
                    var realNode = GraphUtils.GetRealNode(pipeGraph, node);
                    var parent = TreeUtils.FindParents(realNode, pipeGraph);

                    // Only the root has no neighbour one level up, and it is alone on level 0, so
                    // this break ends only the final pass.
                    if (parent == null) { break; }

                    var realParent = GraphUtils.GetRealNode(pipeGraph, parent);

                    if (realNode != null)
                    {
                        realParent.NumberOfFeededSprinkler += realNode.NumberOfFeededSprinkler;
                    }
                }
            }
        }
    }
}

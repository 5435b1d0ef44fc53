/*
 * Maps given nodes to the vertex objects the graph itself stores, matching by Node's
 * tolerance-based ==. Callers then read and write Level and sprinkler counts on the graph's own
 * objects rather than on look-alike copies held by edges.
 */
using QuikGraph;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PipeScheduling
{
    static class GraphUtils
    {
        public static IEnumerable<Node> GetRealNodes(UndirectedGraph<Node, PipeData> graph, params Node[] nodes)
        {
            var result = new List<Node>();

            for (int i = 0; i < nodes.Length; i++) 
            {
                // Each node costs a linear scan of the vertices, and the first vertex within
                // tolerance wins.
                var realNode = graph.Vertices.FirstOrDefault(item => item == nodes[i]);

                if (realNode == null) {
                    throw new ArgumentException("Node " + nodes[i].ToString() + " doesn't exist on graph " + graph.ToString());
                }

                result.Add(realNode);
            }
            
            return result;
        }

        public static Node GetRealNode(UndirectedGraph<Node, PipeData> graph, Node nodes)
        {
            return GetRealNodes(graph, nodes).First();
        }
    }
}

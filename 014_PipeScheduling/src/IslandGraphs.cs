/*
 * Splits a graph into its connected pieces. QuikGraph's connected-components pass labels each
 * vertex with a component number, and Flip groups the vertices by that number. Each group becomes
 * a new graph holding those vertices plus every edge of the source graph that joins two of them.
 */
using QuikGraph;
using QuikGraph.Algorithms.ConnectedComponents;
using System.Collections.Generic;
using System.Linq;

namespace PipeScheduling
{
    class IslandGraphs
    {
        internal static IEnumerable<UndirectedGraph<TVertex, TEdge>> GetIslandGraph<TVertex, TEdge>(UndirectedGraph<TVertex, TEdge> totalGraph) where TEdge : IEdge<TVertex>
        {
            List<UndirectedGraph<TVertex, TEdge>> result = new();

            var algo = new ConnectedComponentsAlgorithm<TVertex, TEdge>(totalGraph);
            algo.Compute();
            var dict = Flip(algo.Components);

            // Reads the groups by index 0 to Count-1, which relies on the component numbers being
            // consecutive from zero.
            for (int i = 0; i < dict.Keys.Count; i++)
            {
                UndirectedGraph<TVertex, TEdge> pipeGraph = new();

                var nodes = dict[i];

                pipeGraph.AddVertexRange(nodes);

                // Rebuild graph from vertices
                foreach (var item in pipeGraph.Vertices)
                {
                    // Every ordered pair of distinct vertices is looked up in totalGraph, so an
                    // island of n vertices costs n·(n-1) edge lookups.
                    foreach (var item2 in pipeGraph.Vertices)
                    {
                        if (item.Equals(item2))
                            continue;

                        if (totalGraph.TryGetEdge(item, item2, out TEdge edge))
                        {
                            pipeGraph.AddEdge(edge);
                        }
                    }
                }

                result.Add(pipeGraph);
            }

            return result;
        }


        /// <summary>
        /// Inverts a vertex-to-component map, e.g. {A:0, B:0, C:1} becomes {0:[A,B], 1:[C]}.
        /// </summary>
        private static Dictionary<int, IEnumerable<TVertex>> Flip<TVertex>(IDictionary<TVertex, int> dictionary)
        {
            var result = new Dictionary<int, List<TVertex>>();
            foreach (var pair in dictionary)
            {
                if (!result.TryGetValue(pair.Value, out var list))
                {
                    list = new List<TVertex>();
                    result[pair.Value] = list;
                }

                list.Add(pair.Key);
            }
            return result.ToDictionary(pair => pair.Key, pair => (IEnumerable<TVertex>)pair.Value);
        }
    }
}

using PelnoFen;
using QuikGraph;
using System.Collections.Generic;
using System.Linq;


namespace PipeScheduling
{
    /// <summary>
    /// Breadth-first leveling of a tree, plus parent and child lookups that depend on those levels.
    /// </summary>
    static class TreeUtils
    {
        /// <summary>
        /// Leaves it up to you to select and set up your graph from AutoCAD.
        /// Will assign all nodes in your graph a level. On the graph mutations will occur!
        /// Will return all levels with adjesent nodes on this level.
        /// </summary>
        /// <returns>Return all levels with adjesent nodes on this level.</returns>
        public static Dictionary<int, List<Node>> AssignLevels(UndirectedGraph<Node, PipeData> graph, Node root)
        {
            // Keys take the adjacent-vertex instances returned by the graph, which may be
            // duplicates of the stored vertices. Lookups here rely on Equals and hash.
            var result = new Dictionary<Node, int>();
            var queue = new Queue<Node>();

            // Oprette begyndelsesnode og sætter niveau som 0
            queue.Enqueue(root);

            // Oprette en dictionary der indeholder alle noder i træet og deres niveau

            result[root] = 0;

            // Gennemgå træet BFS og sæt niveauer
            while (queue.Count > 0)
            {
                var node = queue.Dequeue();
                var level = result[node];

                foreach (var neighbor in graph.AdjacentVertices(node))
                {
                    if (!result.ContainsKey(neighbor))
                    {
                        // In a tree, BFS depth equals the distance from the root, so each non-root
                        // node has exactly one neighbour one level up.
                        result[neighbor] = level + 1;
                        queue.Enqueue(neighbor);
                    }
                }

            }

            foreach (Node item in graph.Vertices)
            {
                // Throws KeyNotFoundException if a vertex was unreachable from the root, which
                // happens when the graph is not connected.
                item.Level = result[item];
            }

            foreach (Node node in graph.Vertices) { 
                
                // Only performs the lookup. The result is discarded and nothing is changed.
                Node tree1Node = result.Keys.First(item => item == node); // Find the correct reference when leveled
            }

            // Dictionary med working pointers. Key is level, Value is List of corresponding nodes (Like a group of nodes)
            var pointerDict = new Dictionary<int, List<Node>>();

            // Loop through all nodes (getting key-value pair)
            foreach (var element in result)
            {
                // We hebben set dit node tidligere før
                if (pointerDict.ContainsKey(element.Value))
                {
                    // Adder den til listen eller value er samme niveau
                    pointerDict[element.Value].Add(element.Key);
                }
                else
                {
                    // Hvis vi ikke har set dette niveau før. Opret en ny liste med vores works pointer
                    List<Node> pointers = new List<Node>() { element.Key };
                    // Adder den til vores dictionary med niveau 
                    pointerDict.Add(element.Value, pointers);
                }
            }
            return pointerDict;
        }


        /// <summary>
        /// Finds the parent of the given node on the graph
        /// </summary>
        /// <returns>The parent node</returns>
        public static Node FindParents(Node node, UndirectedGraph<Node, PipeData> graph)
        {
            if (!IsGraphLeveled(graph))
            {
                throw new System.ArgumentException("Graph should be leveled (in FindParents)");// Graph needs to be leveled
            }

            // Get neighbours
            IEnumerable<Node> adjacentNodes = graph.AdjacentVertices(node);
            adjacentNodes = GraphUtils.GetRealNodes(graph, adjacentNodes.ToArray());
            // Filter so it only returns parent

            return adjacentNodes.FirstOrDefault(neighbour => neighbour.Level == node.Level - 1);
        }

        /// <summary>
        /// Finds the children for a given node
        /// </summary>
        /// <returns> Returns a Enumerable of children, since it can be 0...n</returns>
        public static IEnumerable<Node> FindChildren(UndirectedGraph<Node, PipeData> graph, Node node)
        {
            if (!IsGraphLeveled(graph))
            {
                throw new System.ArgumentException("Graph should be leveled (in FindParents)");// Graph needs to be leveled
            }
            // Get adjacent nodes
            IEnumerable<Node> adjacentNodes = graph.AdjacentVertices(node);
            adjacentNodes = GraphUtils.GetRealNodes(graph, adjacentNodes.ToArray());

            // Filter so it only return children
            return adjacentNodes.Where(neighbour => neighbour.Level == node.Level + 1);
        }

        /// <summary>
        /// Checks if the graph is leveled which is a required step. If leveled
        /// it has x nodes with time on node.Level > -1, which means 0 (root) level or above (x > 0)
        /// </summary>
        /// <returns>
        /// True if it is leveled, false if not leveled (a node is -1 in Level property)
        /// </returns>

        public static bool IsGraphLeveled(UndirectedGraph<Node, PipeData> graph)
        {
            foreach (Node item in graph.Vertices)
            {
                if (item.Level == -1)
                {
                    return false;
                }
            }

            return true;
        }
    }
}

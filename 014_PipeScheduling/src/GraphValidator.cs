/*
 * Accepts a pipe graph only when it is non-null and passes the vertex/edge count test in IsCyclic;
 * IsTree is simply its negation.
 */
using QuikGraph;

namespace PipeScheduling
{
    class GraphValidator
    {
        private UndirectedGraph<Node, PipeData> PipeGraph { get; set; }

        public GraphValidator(UndirectedGraph<Node, PipeData> pipeGraph)
        {
            PipeGraph = pipeGraph;
        }

        public bool Validate()
        {
            if (PipeGraph == null) {
                return false;
            }

            if (IsCyclic(PipeGraph)) {
                return false;
            }

            return true;
        }

        public static bool IsCyclic(UndirectedGraph<Node, PipeData> pipeGraph)
        {
            // A connected tree has exactly one more vertex than edges: 4 nodes with 3 pipes pass,
            // while 4 nodes with 4 pipes count as cyclic.
            if (pipeGraph.VertexCount - pipeGraph.EdgeCount == 1) {
                return false;
            }
            return true;
        }

        public static bool IsTree(UndirectedGraph<Node, PipeData> pipeGraph)
        {
            return !IsCyclic(pipeGraph);
        }
    }
}

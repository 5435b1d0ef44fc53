/*
 * Marks graph vertices that coincide with sprinkler block insertion points as Sprinkler and every
 * other vertex as Elbow; the other ConnectionType values are not assigned here. These types decide
 * which nodes start with a sprinkler count of one in PipeSchedualing.
 */
using Autodesk.AutoCAD.Geometry;


using QuikGraph;

namespace PipeScheduling
{
    class NodeTypeAssigner
    {
        private UndirectedGraph<Node, PipeData> _graph;

        public NodeTypeAssigner(UndirectedGraph<Node, PipeData> graph)
        {
            _graph = graph;
        }

        public void Initialize()
        {
            AssignSprinklers();
            AssignConnections();
        }

        private void AssignConnections()
        {
            foreach (var item in _graph.Vertices)
            {
                if (item.Type != ConnectionType.Sprinkler)
                {
                    item.Type = ConnectionType.Elbow;
                }
            }
        }

        private void AssignSprinklers()
        {
            // Positions are collected once up front, and each vertex is then compared with every
            // position.
            var allSprinklers = SprinklerFinder.FindAllPositions();

            foreach (var vertex in _graph.Vertices)
            {
                foreach (var sprinklerPosition in allSprinklers)
                {
                    if (vertex.Point == sprinklerPosition)
                    {
                        vertex.Type = ConnectionType.Sprinkler;
                    }
                }
            }
        }
    }
}

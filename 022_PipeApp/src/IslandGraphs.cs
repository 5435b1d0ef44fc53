/*
 * Splits an undirected graph into one subgraph per connected component ("island"). GetIslandGraph
 * runs QuikGraph's connected-components algorithm, which maps each vertex to a component number.
 * Flip inverts that map into number → vertices. Each vertex group is then rebuilt as a new graph
 * holding those vertices plus every edge the original graph has between two of them.
 */
using System.Collections.Generic;

using ApplicationServices = Autodesk.AutoCAD.ApplicationServices;
using DatabaseServices = Autodesk.AutoCAD.DatabaseServices;
using Geometry = Autodesk.AutoCAD.Geometry;
using QuikGraph;
using QuikGraph.Algorithms.ConnectedComponents;
using static NSVLibUtils.Bahrani.Utilities;
using System.Linq;

namespace PipeApp
{
  internal class IslandGraphs
  {
    internal static IEnumerable<UndirectedGraph<TVertex, TEdge>> GetIslandGraph<TVertex, TEdge>(UndirectedGraph<TVertex, TEdge> totalGraph) where TEdge : IEdge<TVertex>
    {
      List<UndirectedGraph<TVertex, TEdge>> retVal = new List<UndirectedGraph<TVertex, TEdge>>();
      ConnectedComponentsAlgorithm<TVertex, TEdge> comps = new ConnectedComponentsAlgorithm<TVertex, TEdge>(totalGraph);
      comps.Compute();
      var comlist = Flip<TVertex>(comps.Components);
      // Uses the loop index as the dictionary key, so it relies on the component numbers running 0
      // to Count-1, as the algorithm assigns them; an empty graph gives an empty list.
      for (int i = 0; i < comlist.Keys.Count; i++)
      {
        UndirectedGraph<TVertex, TEdge> lut = new UndirectedGraph<TVertex, TEdge>();
        var vertList = comlist[i];
        lut.AddVertexRange(vertList);
        // Checks every ordered pair of distinct vertices, so the work grows with the square of the
        // component size. Each edge is found once from each end, and the ContainsEdge test keeps
        // it from being added twice.
        foreach (var v in lut.Vertices)
          foreach (var v1 in lut.Vertices)
            if (v.Equals(v1) == false)
              if (totalGraph.TryGetEdge(v, v1, out TEdge edg) && !lut.ContainsEdge(edg))
                lut.AddEdge(edg);
        retVal.Add(lut);
      }
      return retVal;
    }
    /// <summary>
    /// Groups vertices by component number; for example {a:0, b:1, c:0} becomes {0:[a,c], 1:[b]}.
    /// </summary>
    private static Dictionary<int, IEnumerable<TVertex>> Flip<TVertex>(IDictionary<TVertex, int> dictionary)
    {
      var newDict = new Dictionary<int, List<TVertex>>();
      foreach (var pair in dictionary)
      {
        if (!newDict.TryGetValue(pair.Value, out var list))
        {
          list = new List<TVertex>();
          newDict[pair.Value] = list;
        }
        list.Add(pair.Key);
      }
      return newDict.ToDictionary(pair => pair.Key, pair => (IEnumerable<TVertex>)pair.Value);
    }
    public IslandGraphs() { }
  }
}

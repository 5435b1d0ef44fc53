/*
 * Removing the trailing vertex makes the previously clicked vertex follow the cursor; returning
 * false keeps the jig running.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix.KeywordHandlers
{
    public class SimpleUndoHandler : ITransformPL
    {
        public bool Handle(Polyline pl)
        {
            pl.RemoveVertexAt(pl.NumberOfVertices - 1);
            return false;
        }
    }
}

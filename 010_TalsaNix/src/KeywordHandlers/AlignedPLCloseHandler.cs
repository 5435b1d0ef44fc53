/*
 * Handles Close by removing the cursor vertex and closing through AlignedClose, which squares the
 * closing edge, then returns true to end the jig.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix.KeywordHandlers
{
    internal class AlignedPLCloseHandler : ITransformPL
    {
        public bool Handle(Polyline pl)
        {
            var drawer = new AlignedWallDrawer();

            pl.RemoveVertexAt(pl.NumberOfVertices - 1);

            drawer.Close(pl);

            return true;
        }
    }
}

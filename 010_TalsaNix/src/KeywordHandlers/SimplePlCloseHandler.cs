/*
 * Handles Close by dropping the cursor-following vertex and closing the polyline unchanged, then
 * returns true to end the jig.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix.KeywordHandlers
{
    internal class SimplePlCloseHandler : ITransformPL
    {
        public bool Handle(Polyline pl)
        {
            var drawer = new SimpleWallDrawer();

            pl.RemoveVertexAt(pl.NumberOfVertices - 1);

            drawer.Close(pl);


            return true;
        }
    }
}

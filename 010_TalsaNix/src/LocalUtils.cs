/*
 * Strips a polyline back to its first vertex and returns it; a polyline with zero or one vertex is
 * left unchanged.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix
{
    public static class LocalUtils
    {
        public static Polyline Clear(this Polyline pl)
        {
            while (pl.NumberOfVertices > 1)
            {
                pl.RemoveVertexAt(pl.NumberOfVertices - 1);
            }

            return pl;
        }
    }
}

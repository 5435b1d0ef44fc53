/*
 * Holds the drawing path that block definitions are imported from.
 */
using PelnoFen;

namespace PipeApp
{
    static class Config
    {
        internal static string DBAdress = Address.cadPath+"dwgFiles\\InsertConnectionsBlocks.dwg";
    }

}

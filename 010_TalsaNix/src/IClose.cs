/*
 * Contract for one operation applied to an existing AutoCAD Polyline, returning nothing.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix
{
    public interface IClose
    {
        void Close(Polyline currentPolyline);
    }
}

/*
 * Contract producing an AutoCAD Polyline from no arguments; implementers decide its construction.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix
{
    public interface IPlSetting
    {
        Polyline SetInitialPL();
    }
}

/*
 * Contract for an operation on a Polyline that reports its outcome as a bool.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix.KeywordHandlers
{
    public interface ITransformPL
    {
        bool Handle(Polyline pl);
    }
}

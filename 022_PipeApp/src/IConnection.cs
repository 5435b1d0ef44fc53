/*
 * Declares a contract for types that expose a block reference.
 */
using Autodesk.AutoCAD.DatabaseServices;
using PelnoFen;
using NSVLibUtils;
using Pipe;

namespace PipeApp;

internal interface IConnection
{
    BlockReference GetBlock();
}

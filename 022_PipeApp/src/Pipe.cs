/*
 * Declares a pipe contract, a centre line and width with equality, and an enumeration of
 * connection kinds with explicit values.
 */
using System;

using Autodesk.AutoCAD.DatabaseServices;
using PelnoFen.Enums;
using PelnoFen;
using NSVLibUtils;
using Autodesk.AutoCAD.Geometry;
using PipeScheduling;
using Pipe;

namespace PipeApp
{
    public interface IPipe: IEquatable<IPipe>
    {
        Line PipeLine { get; }
        double Width { get; }
    }

    public enum ConnectionType
    {
        None = 0,
        DROP = -2,
        RN = 2,
        FH = 3,
        SPRIG = 4,
        Sprig = 5,
        Drop = 6,
        RiserNipple = 7,
        LookDown = 8
    }
}

/*
 * Defines enumerations for sizing method, pipe material, main or branch pipe type, and elevation
 * relative to the previous pipe. It also declares a simple-pipe contract that exposes a line and
 * splits at a point into two pipes.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using AcadApp = Autodesk.AutoCAD.ApplicationServices.Application;
using PelnoFen;
using NSVLibUtils;


namespace PipeApp
{
    public enum SizingMethod
    {
        Default = 0,
        PipeScheduling = 1,
        AssignNow = 2
    }
    public enum MaterialEnum
    {
        Black_Steel = 0,
        Galvanized_Steel,
        Stainless_Steel,
        Copper,
        CPVC,
        Brass
    }
    public enum PipeType
    {
        None = 0,
        Main = 1,
        Branch = 2
    }
    public enum PipeElevation
    {
        BelowPrevious,
        AbovePrevious
    }
}

namespace PipeApp.Pipe
{
    interface ISimplePipe
    {
        Line Line { get; }
        (ISimplePipe p1, ISimplePipe p2) Break(Point3d pt);
    }
}

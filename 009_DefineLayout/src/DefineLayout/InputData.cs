using Autodesk.AutoCAD.DatabaseServices;
using PelnoFen;

namespace DefineLayout
{
    /// <summary>
    /// This static state is shared by the window and the command loop, and its values last across
    /// command runs in the same session.
    /// </summary>
    public static class InputData
    {
        /// <summary>
        /// Drawing Unit, Metric or Imperial
        /// </summary>
        public static Enums.Unit Unit { get; set; }
        public static LineWeight LineWeight { get; set; }
        public static bool UsetLineWeight { get; set; }
        /// <summary>
        /// The action user choose on the first form
        /// </summary>
        public static ButtonHandlerResult ButtonHandlerResult { get; set; }
        /// <summary>
        /// Line Or rectangle
        /// </summary>
        public static BeamCreationType BeamCreationType { get; set; }
        /// <summary>
        /// The setter is internal, so only this assembly can change it.
        /// </summary>
        public static bool HasShownOnWallError { get; internal set; }
    }
}

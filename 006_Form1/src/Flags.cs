/*
 * Holds one program-wide static flag, JigStatus, which starts false and which any code can set.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;

namespace Form1
{
    public static class Flags
    {
        public static bool JigStatus = false;
    }
}

using System;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;

namespace TalsaNix {
    /// <summary>
    /// Walls go on the BRAVOTRAWall layer, with color and line weight ByLayer.
    /// </summary>
    public class WallSettings : IPlSetting {
        public Polyline SetInitialPL() {
            var polyline = new Polyline();

            // Fails before the jig is built when the layer is absent from the drawing.
            if (!Check.LayerExist("BRAVOTRAWall")) {
                throw new Exception("Layer BRAVOTRAWall Doesn't exist");
            }

            polyline.Layer = "BRAVOTRAWall";
            polyline.Color = Color.FromColorIndex(ColorMethod.ByLayer, 256);
            polyline.LineWeight = LineWeight.ByLayer;
            return polyline;
        }
    }
}

using System;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;

namespace TalsaNix {
    /// <summary>
    /// Soffits go on the BRAVOTRASoffit layer, with color and line weight ByLayer.
    /// </summary>
    public class SoffitSettings : IPlSetting {
        public Polyline SetInitialPL() {
            var polyline = new Polyline();

            // Fails before the jig is built when the layer is absent from the drawing.
            if (!Check.LayerExist("BRAVOTRASoffit")) {
                throw new Exception("Layer BRAVOTRASoffit Doesn't exist");
            }

            polyline.Layer = "BRAVOTRASoffit";
            polyline.Color = Color.FromColorIndex(ColorMethod.ByLayer, 256);
            polyline.LineWeight = LineWeight.ByLayer;
            return polyline;
        }
    }
}

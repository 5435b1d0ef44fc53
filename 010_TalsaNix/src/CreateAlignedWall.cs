/*
 * Builds a jig that draws a wall outline whose segments are squared horizontally or vertically,
 * with no snap polyline. FixStartPoint does nothing once the polyline has more than one vertex.
 * Move loops until the outline closes, Close is chosen, or Enter or Esc ends input, and then
 * returns the polyline.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using TalsaNix.KeywordHandlers;
using TalsaNix.PromptHandler;
using PelnoFen.Enums;

namespace TalsaNix {
    public class CreateAlignedWall {
        private JigPolyline _jigPolyline;

        public CreateAlignedWall(Unit unit, bool mustClose = false) {
            IPlSetting setting = new WallSettings();
            IPolylineDrawer drawer = new AlignedWallDrawer();
            IJigOptionPL jigOptions = new JigWallPrompt();
            PLKeywordHandler keywordHandler = new SimpleWallPLHandler();
            _jigPolyline = new JigPolyline(setting, drawer, unit, jigOptions, keywordHandler, null, mustClose);
        }

        public void FixStartPoint(Point3d startPoint) {
            _jigPolyline.SetStartPoint(startPoint);
        }

        public Polyline Move() {
            _jigPolyline.Move();
            return _jigPolyline.Result;
        }
    }
}

/*
 * Builds a jig that draws a soffit outline against an existing wall polyline. Each vertex snaps
 * onto the wall when within tolerance and is then squared to the previous vertex. FixStartPoint
 * only has an effect before the first pick. Move runs the prompt loop and returns the polyline.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using TalsaNix.KeywordHandlers;
using TalsaNix.PromptHandler;
using PelnoFen.Enums;

namespace TalsaNix {
    public class CreateAlignedSoffit {
        private JigPolyline _jigPolyline;

        public CreateAlignedSoffit(Unit unit, Polyline wallPL, bool mustClose = false) {
            IPlSetting setting = new SoffitSettings();
            IPolylineDrawer drawer = new AlignedSoffitDrawer();
            IJigOptionPL jigOptions = new JigSoffitPrompt(wallPL);
            PLKeywordHandler keywordHandler = new SoffitPLHandler();
            // Because wallPL is also the snap target, the jig also finishes once both the first
            // and the last vertex lie on the wall.
            _jigPolyline = new JigPolyline(setting, drawer, unit, jigOptions, keywordHandler, wallPL, mustClose);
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

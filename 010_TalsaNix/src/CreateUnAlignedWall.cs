/*
 * Builds a jig that draws a free-form wall outline. Picked points are used as they are, Close
 * closes the polyline as drawn, and Undo takes back the last pick. Move runs the drag loop with
 * ortho mode switched off and returns the resulting polyline.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using TalsaNix.KeywordHandlers;
using TalsaNix.PromptHandler;
using PelnoFen.Enums;
using ApplicationServices = Autodesk.AutoCAD.ApplicationServices.Application;

namespace TalsaNix {
    public class CreateUnAlignedWall {
        private JigPolyline _jigPolyline;

        public CreateUnAlignedWall(Unit unit, bool mustClose = false) {
            IPlSetting setting = new WallSettings();
            IPolylineDrawer drawer = new SimpleWallDrawer();
            IJigOptionPL jigOptions = new JigWallPrompt();
            PLKeywordHandler keywordHandler = new WallPLHandler();
            _jigPolyline = new JigPolyline(setting, drawer, unit, jigOptions, keywordHandler, null, mustClose);
        }

        public void FixStartPoint(Point3d startPoint) {
            _jigPolyline.SetStartPoint(startPoint);
        }

        public Polyline Move() {
            // Ortho mode is turned off for the drag, and the finally block restores the user's
            // setting even if the jig throws, for example on an invalid polyline or an unknown
            // keyword.
            var db = ApplicationServices.DocumentManager.MdiActiveDocument.Database;
            var orthoMode = db.Orthomode;
            db.Orthomode = false;
            try {
                _jigPolyline.Move();
            }
            finally {
                db.Orthomode = orthoMode;
            }

            return _jigPolyline.Result;
        }
    }
}

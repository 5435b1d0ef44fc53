/*
 * Builds the point prompt for each soffit pick. The choice depends on the polyline's vertex count,
 * which includes the vertex following the cursor, and on whether the outline crosses the wall
 * polyline. A single vertex means the start point is being requested. Close is offered only once
 * there are more than three vertices and the outline does not meet the wall; otherwise only Undo
 * is offered.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace TalsaNix.PromptHandler {
    public class JigSoffitPrompt : IJigOptionPL {
        private Polyline _wallPL;

        public JigSoffitPrompt(Polyline wallPl) {
            _wallPL = wallPl;
        }

        public JigPromptPointOptions GetPrompt(Polyline pl) {
            var options = new JigPromptPointOptions();
            if (pl.NumberOfVertices == 1) {
                options.Message = "\nStart point of soffit's boundary: ";
            }
            else if (IntersectionCount(_wallPL, pl) == 0 && pl.NumberOfVertices > 3) {
                options.SetMessageAndKeywords("\nSpecify next point or [Undo/Close]: ", "Undo Close");
            }
            else {
                options.SetMessageAndKeywords("\nSpecify next point:[Undo]", "Undo");
            }

            options.UserInputControls = UserInputControls.Accept3dCoordinates | UserInputControls.NullResponseAccepted |
                                        UserInputControls.NoNegativeResponseAccepted |
                                        UserInputControls.GovernedByOrthoMode;
            return options;
        }

        private int IntersectionCount(Polyline wallPL, Polyline pl) {
            var points = new Point3dCollection();
            // Intersections are counted on both curves as drawn, not on their extensions; zero is
            // passed for both graphics-system markers.
            wallPL.IntersectWith(pl, Intersect.OnBothOperands, points, new System.IntPtr(), new System.IntPtr());
            return points.Count;
        }
    }
}

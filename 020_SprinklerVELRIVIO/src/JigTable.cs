using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using System.Collections.Generic;

namespace SprinklerVELRIVIO
{
    /// <summary>
    /// Jig for dragging a table 
    /// </summary>
    /// 
    public class JigTable : DrawJig
    {
        public Point3d dragPoint;

        protected BlockReference br;

        private IEnumerable<Entity> ents;

        private Table _table;

        public Matrix3d Transform { get; private set; }

        public JigTable(Table table)
        {
            _table = table;
        }


        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            // Create the options for our single-point prompt

            var options = new JigPromptPointOptions();
            options.SetMessageAndKeywords("\nSpecify destination point or " +
                                        " [Scale/TextHeight]: ",

                                         "Scale TextHeight");
            // Set the options for the input controls

            options.UserInputControls = UserInputControls.GovernedByOrthoMode;
            options.UserInputControls = UserInputControls.NullResponseAccepted;
            // Let's request a point using our JigPrompts object

            // We'll use its built-in input controls

            // JigPrompts.AcquirePoint() handles pan / zoom for us
            var result = prompts.AcquirePoint(options);

            // An unchanged point returns NoChange, so the table is not redrawn while the cursor is
            // still.
            if (dragPoint.IsEqualTo(result.Value))
                return SamplerStatus.NoChange;
            else if (result.Status == PromptStatus.OK)
            {
                dragPoint = result.Value;
                return SamplerStatus.OK;
            }
            else
            {
                // Any status other than OK, including a typed keyword or an empty response, ends
                // the drag as cancelled.
                return SamplerStatus.Cancel;
            }
        }

       

        protected override bool WorldDraw(WorldDraw draw)
        {
            {
                // Get the world geometry from WorldDraw. Note that this is
                // a property that can be null.

                WorldGeometry geom = draw.Geometry;

                if (geom != null)
                {
                    // This is a pure move from the origin by dragPoint, so the table is drawn
                    // offset from where it is stored. For example, dragPoint (10,5,0) shifts it by
                    // 10 in X and 5 in Y. Callers can read Transform afterwards to place it.
                    Transform =
                   Matrix3d.Displacement(
                     dragPoint.GetAsVector()
                   );

                    geom.PushModelTransform(Transform);

                    // And finally our table

                    geom.Draw(_table);

                   
                    // Every push must be matched by a pop, or later drawing keeps the offset.
                    geom.PopModelTransform();
                }
            }
            return true;

        }
    }
}

/*
 * Drags an existing block reference around the drawing so the user can pick its insertion point,
 * drawing a live preview at each cursor sample. Sampler records each new point and WorldDraw
 * redraws the reference there; after the drag, Position and BlockRef expose the result.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;

namespace PipeApp
{
    public class BlockInsertJig : DrawJig
    {
        BlockReference _blockRef;
        Point3d _position;
        public BlockInsertJig(BlockReference blockRef)
        {
            _blockRef = blockRef;
            _position = Point3d.Origin;
         }

        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            JigPromptPointOptions option = new JigPromptPointOptions("\nSpecify insertion point:");
            // Pressing Enter with no point gives a non-OK status, which the check below turns into
            // a cancel.
            option.UserInputControls = UserInputControls.Accept3dCoordinates | UserInputControls.NullResponseAccepted;
            PromptPointResult result = prompts.AcquirePoint(option);

            if (result.Status != PromptStatus.OK)
                return SamplerStatus.Cancel;

            // An unchanged point skips the redraw; since _position starts at the origin, a first
            // sample exactly at the origin also reports NoChange.
            if (result.Value.IsEqualTo(_position))
            {
                return SamplerStatus.NoChange;
            }

            _position = result.Value;
            _blockRef.Position = result.Value;
            return SamplerStatus.OK;
        }

        protected override bool WorldDraw(WorldDraw draw)
        {
            if (_blockRef != null)
            {
                // Reapplied here so the preview always matches the last accepted sample.
                _blockRef.Position = _position;
                draw.Geometry.Draw(_blockRef);
            }
            return true;
        }

        public Point3d Position
        {
            get { return _position; }
        }
        public BlockReference BlockRef
        {
            get 
            {
                return _blockRef;
            }
        }
    }
}

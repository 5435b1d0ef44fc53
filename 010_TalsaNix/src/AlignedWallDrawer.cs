/*
 * Combines squared vertex placement, without snapping, with the right-angle close.
 */
namespace TalsaNix {
    public class AlignedWallDrawer : SimpleDrawer {
        public AlignedWallDrawer() {
            _addvertex = new AlignedAdder();
            _close = new AlignedClose();
        }
    }
}

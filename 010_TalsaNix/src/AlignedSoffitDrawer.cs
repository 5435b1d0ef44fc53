/*
 * Combines snap-then-square vertex placement with the right-angle close, for soffits.
 */
namespace TalsaNix {
    public class AlignedSoffitDrawer : SimpleDrawer {
        public AlignedSoffitDrawer() {
            _addvertex = new AlignSnappAdder();
            _close = new AlignedClose();
        }
    }
}

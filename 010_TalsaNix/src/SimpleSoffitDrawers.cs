/*
 * Snaps vertices onto the reference polyline without squaring them, and closes as drawn.
 */
namespace TalsaNix {
    public class SimpleSoffitDrawers : SimpleDrawer {
        public SimpleSoffitDrawers() {
            _addvertex = new SnappedAdder();
            _close = new SimpleClose();
        }
    }
}

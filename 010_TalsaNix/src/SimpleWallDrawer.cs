/*
 * Uses picked points as they are and closes the outline as drawn.
 */
namespace TalsaNix {
    public class SimpleWallDrawer : SimpleDrawer {
        public SimpleWallDrawer() {

            _addvertex = new SimpleAdder();
            _close = new SimpleClose();

        }
    }
}

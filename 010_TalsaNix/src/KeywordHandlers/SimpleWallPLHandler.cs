/*
 * Keyword set for squared walls: Close squares the closing edge, and Undo drops the trailing
 * vertex.
 */
namespace TalsaNix.KeywordHandlers {
    public class SimpleWallPLHandler : PLKeywordHandler {
        public SimpleWallPLHandler() {
            ITransformPL changeToClose = new AlignedPLCloseHandler();
            var undo = new SimpleUndoHandler();
            AddHandler("Close", changeToClose);
            AddHandler("Undo", undo);
        }
    }
}

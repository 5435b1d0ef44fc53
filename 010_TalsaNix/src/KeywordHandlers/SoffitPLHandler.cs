/*
 * Keyword set for soffits: Close squares the closing edge, and Undo takes back the last pick.
 */
namespace TalsaNix.KeywordHandlers {
    public class SoffitPLHandler : PLKeywordHandler {
        public SoffitPLHandler() {
            var changeToClose = new AlignedPLCloseHandler();
            var undo = new SimpleUndoHandler();
            AddHandler("Close", changeToClose);
            AddHandler("Undo", undo);
        }
    }
}

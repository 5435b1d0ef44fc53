/*
 * Keyword set for free-form drawing: Close closes the outline as drawn, and Undo drops the
 * trailing vertex.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix.KeywordHandlers {
    public class SimplePLHandler : PLKeywordHandler {
        public SimplePLHandler() {
            var changeToClose = new SimplePlCloseHandler();
            var undo = new SimpleUndoHandler();
            AddHandler("Close", changeToClose);
            AddHandler("Undo", undo);
        }
    }
}

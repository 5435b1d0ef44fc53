/*
 * Registers exactly the same Close and Undo handlers as SimplePLHandler.
 */
namespace TalsaNix.KeywordHandlers {
    public class WallPLHandler : SimplePLHandler {
        public WallPLHandler() {
        }
    }
}

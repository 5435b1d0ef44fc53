/*
 * Holds one static flag that the exploder writes into each pipe's data.
 */
namespace PipeApp.AutoSprinkExploder
{
    public static class InputData
    {
        public static bool IsDrawingMain = true;
    }

    
}

/*
 * Declares a contract for objects that can switch their on-screen display.
 */
namespace SprinklerCoverage
{
    interface IToggle
    {
        void ToggleOnScreen();
    }

}

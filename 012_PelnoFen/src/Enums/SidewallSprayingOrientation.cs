/*
 * Seven values; Error is 0, so a default or unset value reads as Error.
 */
namespace PelnoFen.Enums

{
    public enum SidewallSprayingOrientation
    {
        Error,
        TopToBottom,
        BottomToTop,
        LeftToRight,
        RightToLeft,
        Normal,
        None
    }
}

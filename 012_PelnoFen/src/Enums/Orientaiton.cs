/*
 * Three values numbered 0 to 2, with NotOrthogonal between Horizontal and Vertical.
 */
namespace PelnoFen.Enums
{
    public enum Orientaiton
    {
        Horizontal,
        NotOrthogonal,
        Vertical
    }
}

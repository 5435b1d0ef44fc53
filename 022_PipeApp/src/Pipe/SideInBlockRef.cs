/*
 * Enumeration of positions: none, start, middle or end.
 */
namespace Pipe;

    public enum SideInBlockRef
    {
        None, Start, Middle, End
    }

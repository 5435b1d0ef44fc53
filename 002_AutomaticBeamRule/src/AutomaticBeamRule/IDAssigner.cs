/*
 * Hands out increasing obstruction IDs from 1: first call 1, then 2; Reset restarts at 1.
 */
namespace AutomaticBeamRule
{
    static class IDAssigner
    {
        static int ObsturctionObjectID = 1;
        public static int GetObstructionObjectID()
        {
            return ObsturctionObjectID++;
        }
        public static void Reset()
        {
            ObsturctionObjectID = 1;
        }
    }
}

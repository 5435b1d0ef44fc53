/*
 * Walks a path up a given number of parent directories and returns the result with a trailing
 * backslash.
 */
using System.IO;

namespace InsertBlocks
{
    public class FindPath
    {
        public static string GetParentDirectory(string path, int levelsUp)
        {
            string currentPath = path;
            for (int i = 0; i < levelsUp; i++)
            {
                // For example, "C:\a\b\c" with levelsUp 2 gives "C:\a\", and levelsUp 0 returns
                // the path unchanged plus a backslash.
                currentPath = Directory.GetParent(currentPath).FullName;
            }
            return currentPath + "\\";
        }
    }
}

using System.IO;

namespace ExeLoader
{
    public class FindPath
    {
        /// <summary>
        /// Walks up levelsUp parent folders and appends a trailing directory separator (a backslash on
        /// Windows). Zero levels returns the input with a separator added.
        /// </summary>
        public static string GetParentDirectory(string path, int levelsUp)
        {
            string result = path;
            for (int i = 0; i < levelsUp; i++)
            {
                // GetParent returns null at a root, so asking for more levels than the path has
                // throws here.
                result = Directory.GetParent(result).FullName;
            }
            return result + Path.DirectorySeparatorChar;
        }
    }
}

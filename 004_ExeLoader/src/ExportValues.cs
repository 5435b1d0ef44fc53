/*
 * Stores key/value pairs in a StringCollection as single "key/value" strings. The key is the first
 * four '/'-separated segments and the value is everything after them.
 */
using System.Collections.Specialized;
using System.Windows.Forms;
namespace ExeLoader;
public class ExportValues
{
    /// <summary>
    /// Example: "a/b/c/d/x/y" gives ("a/b/c/d", "x/y"), "a/b/c/d" gives ("a/b/c/d", ""), and fewer
    /// than four segments gives (null, null).
    /// </summary>
    public static (string, string?) export(string input)
    {
        // Check for null or empty input
        if (string.IsNullOrEmpty(input))
        {
            return (null, null);
        }
        // Split the input based on '/'
        string[] segments = input.Split('/');
        // Ensure we have at least 4 elements
        if (segments.Length >= 4)
        {
            string key="";
            for(int i =4;i< segments.Length ;i ++)
            {
                key += segments[i];
                if(i != segments.Length - 1)
                {
                    key += "/";
                }
            }
            return (segments[0] + "/"+ segments[1] + "/"+ segments[2] + "/" + segments[3], key);
        }
        return (null, null);
    }
    public static string merge(string key,string value)
    {
        return key + "/" + value;
    }
    /// <summary>
    /// Changes input in place and returns it. A key matches only when it has exactly four segments;
    /// any other key never equals a stored key, so each call appends a new entry.
    /// </summary>
    public static StringCollection addData(StringCollection input, string key, string note)
    {
        StringCollection result = input;
        bool key_exit = false;
        //修改备注
        for (int i = 0; i < result.Count; i++)
        {
            var exportData = export(result[i]);
            string getKey = exportData.Item1;
            if (getKey == key)
            {
                result[i] = merge(key, note);
                key_exit = true;
                break;
            }
        }
        //如果key不存在就添加一个新的key
        if(key_exit == false)
        {
            result.Add(merge(key,note));
        }
        return result;
    }
    /// <summary>
    /// Returns the value of the first entry with this key, or null when none has it.
    /// </summary>
    public static string? readData(StringCollection input,string key)
    {
        foreach(string item in input)
        {
            var exportData = export(item);
            string getKey = exportData.Item1;
            string? getVaule = exportData.Item2;
            if(getKey == key)
            {
                return getVaule;
            }
        }
        return null;
    }
}

/*
 * Registers the AutoCAD command NGN, which runs the NorbeDor initialization and then builds
 * FormProj, showing it only when its formSaving flag is set. showMtext takes an MText, applies a
 * font format code to its contents, lets the user pick a point through JigMtext, and appends the
 * text to model space inside a transaction. Helpers read a file into a string and pull single
 * values or integer arrays out of JSON text by plain string search. checkLicense loads a DLL from
 * the current user's roaming plugin folder and invokes its checkLicense by reflection.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Form1;
using NorbeDor;
using System;
using System.IO;
using System.Linq;

[assembly: CommandClass(typeof(Form1.CommandClass))]

namespace Form1
{
    public class CommandClass
    {
        static void Main()
        {
            
        }
        /// <summary>
        /// 命令行呼出，指令名=NGN
        /// </summary>
        [CommandMethod("NGN")]

        public void testform()
        {
            try
            {
                // Any exception from initialization ends the command silently, so the form is
                // never created.
                NorbeDor.Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.NGN);
            }
            catch { return; }
            Main();
            FormProj f = new FormProj();
            // The form is shown modeless, and only when it reports formSaving as true.
            if (f.formSaving)
            {
                f.Show();
            }
        }
        /// <summary>
        /// Places the notes built by FormProj: the user picks the insertion point with JigMtext, and the
        /// MText, in the chosen font, is appended to model space. Nothing is placed when the jig is off or
        /// the pick is cancelled.
        /// </summary>
        public static void showMtext(MText mtext, string fontStyle, bool jigStatus)
        {
            if (!jigStatus) return;
            var db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            // Wraps the text in an inline MText font code with bold, italic, charset and pitch all
            // zero, e.g. fontStyle "Arial" and "abc" give {\fArial|b0|i0|c0|p0;abc}.
            mtext.Contents = "{\\f" + fontStyle + "|b0|i0|c0|p0;" + mtext.Contents + "}";
            var jig = new JigMtext(mtext);
            // No position means the pick was cancelled, and the MText is never added to the
            // database.
            if (!jig.Position.HasValue) return;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                var blockTable = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
                var modelSpace = (BlockTableRecord)tr.GetObject(blockTable[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                mtext.Location = jig.Position.Value;
                modelSpace.AppendEntity(mtext);
                // Registers the new entity with the transaction; if anything throws before Commit,
                // disposing the transaction rolls the append back.
                tr.AddNewlyCreatedDBObject(mtext, true);
                tr.Commit();
            }
        }
        // 读取 JSON 文件的方法（使用 StreamReader）
        static string ReadJsonFile(string filePath)
        {
            using (StreamReader reader = new StreamReader(filePath))
            {
                return reader.ReadToEnd();
            }
        }
        // 从 JSON 字符串中获取指定键的字符串值
        static string GetJsonValue(string jsonString, string key)
        {
            // Matches the quoted key followed directly by a colon, at its first occurrence
            // anywhere in the text, nested objects included.
            int keyIndex = jsonString.IndexOf("\"" + key + "\":", StringComparison.Ordinal);
            if (keyIndex == -1)
                throw new InvalidOperationException($"Key '{key}' not found in JSON.");

            int valueStartIndex = jsonString.IndexOf(':', keyIndex) + 1;
            // The value ends at the next comma, brace or bracket, e.g. {"name": "abc", "n": 5}
            // with key "name" yields "abc" once trimmed and unquoted.
            int valueEndIndex = jsonString.IndexOfAny(new[] { ',', '}', ']' }, valueStartIndex);
            if (valueEndIndex == -1)
                throw new InvalidOperationException($"Value for key '{key}' not found or invalid JSON.");

            string value = jsonString.Substring(valueStartIndex, valueEndIndex - valueStartIndex).Trim();
            // 去掉引号
            if (value.StartsWith("\"") && value.EndsWith("\""))
            {
                value = value.Substring(1, value.Length - 2);
            }

            return value;
        }

        // 从 JSON 字符串中获取指定键的整数类型列表
        static int[] GetJsonArrayValues(string jsonString, string key)
        {
            int keyIndex = jsonString.IndexOf("\"" + key + "\":", StringComparison.Ordinal);
            if (keyIndex == -1)
                throw new InvalidOperationException($"Key '{key}' not found in JSON.");

            int arrayStartIndex = jsonString.IndexOf('[', keyIndex);
            // Takes the first bracketed span after the key, e.g. "ids": [1, 2, 3] becomes
            // "[1,2,3]", then "1,2,3", then {1,2,3}.
            int arrayEndIndex = jsonString.IndexOf(']', arrayStartIndex);
            if (arrayEndIndex == -1)
                throw new InvalidOperationException($"Array value for key '{key}' not found or invalid JSON.");

            string arrayString = jsonString.Substring(arrayStartIndex, arrayEndIndex - arrayStartIndex + 1);
            arrayString = arrayString.Replace(" ", "");

            string[] arrayValues = arrayString.Substring(1, arrayString.Length - 2).Split(',');
            int[] intArray = new int[arrayValues.Length];
            for (int i = 0; i < arrayValues.Length; i++)
            {
                // An empty array "[]" splits into one empty string, which int.Parse rejects with a
                // FormatException.
                intArray[i] = int.Parse(arrayValues[i]);
            }
            return intArray;
        }
        public bool checkLicense(string product_guid, bool err_message_box = false, bool suc_msg_box = false) // 驗證密鑰
        {
            var uname = System.Environment.UserName;
            // GetDirectoryName drops only the trailing backslash, so liblm.dll is looked up inside
            // the contents folder itself.
            var dllPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName("C:\\Users\\" + uname + "\\AppData\\Roaming\\Autodesk\\ApplicationPlugins\\NSV.bundle\\contents\\"), "liblm.dll");
            var dll = System.Reflection.Assembly.LoadFile(dllPath);
            // First throws if the DLL exports no type named LM.
            var className = dll.GetExportedTypes().Where(x => x.Name == "LM").First();
            object[] paraObj = new object[] { product_guid, err_message_box, suc_msg_box };

            // Calls LM.checkLicense as a static method (null target) and casts its result to bool.
            bool b = (bool)(className.InvokeMember("checkLicense", System.Reflection.BindingFlags.InvokeMethod, null, null, paraObj));
            return b;
        }
    }
}

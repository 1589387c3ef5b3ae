/*
 * Writes and reads a small text file of lines shaped "[key]=value" in the user's Documents folder.
 * One routine rebuilds the default file from scratch with fixed version strings for the
 * components. Another returns a key's value by matching text. A third replaces or appends one
 * key's line and creates the file when it is absent. The lookup and the writer build the same
 * "[key]=" pattern, so a value written by one is found by the other.
 */
using System;
using System.IO;

namespace Revit.GARRILOR
{
    internal static class FileRoutines
    {
        /// <summary>
        /// Prefix for the component keys and the file name, e.g. "Updates2025.ini" and
        /// "[2025Ribbon]".
        /// </summary>
        private const string VersionYear = "2025";


        public static void CreateNewUpdateIni()
        {
            var folderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            var folderPath2 = folderPath + "\\BradeRia Files\\Updates\\";
            // Does nothing if the folder already exists, so repeated calls are harmless.
            Directory.CreateDirectory(folderPath2);
            var path = folderPath2 + "Updates" + VersionYear + ".ini";
            // FileMode.Create truncates an existing file, so any values written earlier are
            // discarded.
            var fileStream = new FileStream(path, FileMode.Create, FileAccess.Write);
            var streamWriter = new StreamWriter(fileStream);
            streamWriter.WriteLine("[" + VersionYear + "ParameterXfmr]=1.0.0.04");
            streamWriter.WriteLine("[" + VersionYear + "AddIns]=1.0.0.05");
            streamWriter.WriteLine("[" + VersionYear + "Bridge]=1.0.0.01");
            streamWriter.WriteLine("[" + VersionYear + "FormGraph]=1.0.0.00");
            streamWriter.WriteLine("[" + VersionYear + "Ribbon]=1.0.0.01");
            // The update check reads these two as well; without them every exit would prompt.
            streamWriter.WriteLine("[CodeAnalysis_CSharp]=1.0.0.00");
            streamWriter.WriteLine("[CodeAnalysis]=1.0.0.00");
            streamWriter.Close();
        }

        /// <summary>
        /// Returns "" when the file is missing or no line contains the key.
        /// </summary>
        public static string GetValueFromUpdateIni(string ParameterName, string INIPathToRead)
        {
            var text = "";
            if (File.Exists(INIPathToRead))
            {
                string[] array = File.ReadAllLines(INIPathToRead);
                var list = new System.Collections.Generic.List<string>();
                list.AddRange(array);
                Array.Clear(array, 0, array.Length);
                var num = 0;
                num = 0;
                while (num <= list.Count - 1)
                {
                    // Only the first matching line is used; later duplicates are ignored.
                    if (list[num].Contains("[" + ParameterName + "]="))
                    {
                        text = list[num].Substring(ParameterName.Length + 3);
                        break;
                    }
                    num++;
                }
            }

            return text;
        }

        public static void WriteorCreateValueAndIni(string IniFilePath, string ParameterName, string ValueToWrite)
        {
            if (File.Exists(IniFilePath))
            {
                var array = File.ReadAllLines(IniFilePath);
                var list = new System.Collections.Generic.List<string>();
                list.AddRange(array);
                Array.Clear(array, 0, array.Length);
                var num = 0;
                var num2 = -1;
                num = 0;
                while (num <= list.Count - 1)
                {
                    if (list[num].Contains("[" + ParameterName + "]="))
                    {
                        num2 = num;
                        break;
                    }
                    num++;
                }

                // A missing key is appended at the end, and an existing key's first line is
                // overwritten in place.
                if (num2 == -1)
                    list.Insert(list.Count, "[" + ParameterName + "]=" + ValueToWrite);
                else
                    list[num2] = "[" + ParameterName + "]=" + ValueToWrite;
                array = list.ToArray();
                // Rewrites the whole file as UTF-16, so the other lines are kept but re-encoded.
                File.WriteAllLines(IniFilePath, array, System.Text.Encoding.Unicode);
            }
            else
            {
                var list2 = new System.Collections.Generic.List<string>();
                list2.Add("[" + ParameterName + "]=" + ValueToWrite);
                var array2 = list2.ToArray();
                File.WriteAllLines(IniFilePath, array2, System.Text.Encoding.Unicode);
            }
        }
    }
}

/*
 * Stores settings as lines of the form "[name]=value" in a text file, rewriting the whole file on
 * every write. WriteorCreateValueAndIni reads all lines, replaces the first line holding the key
 * or appends a new one, then writes everything back.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace Revit.GARRILOR
{
    internal static class FileRoutines
    {
        public static void CreateOrUpdateIni()
        {

        }

        public static void WriteorCreateValueAndIni(string IniFilePath, string ParameterName, string ValueToWrite)
        {
            string[] filedata = null;
            List<string> storedlist = new List<string>();

            if (File.Exists(IniFilePath))
            {
                filedata = File.ReadAllLines(IniFilePath);
                storedlist.AddRange(filedata);
                Array.Clear(filedata, 0, filedata.Length);
                int X;

                int recordIndex = -1;

                for (X = 0; X <= storedlist.Count - 1; X++)
                {
                    // The match uses Contains, so a line with text before "[name]=" also matches.
                    // Only the first match is replaced and later duplicates stay as they are.
                    if (storedlist[X].Contains("[" + ParameterName + "]="))
                    {
                        recordIndex = X;
                        break;
                    }
                }

                if (recordIndex == -1)
                {
                    // Add new Param
                    storedlist.Insert(storedlist.Count, "[" + ParameterName + "]=" + ValueToWrite);
                }
                else
                {
                    // replace existing param
                    storedlist[recordIndex] = "[" + ParameterName + "]=" + ValueToWrite;
                }

                filedata = storedlist.ToArray();
                IEnumerable<string> stringenum = filedata as IEnumerable<string>;
                // The file is overwritten in UTF-16 (Encoding.Unicode), whatever encoding it had
                // before.
                File.WriteAllLines(IniFilePath, stringenum, System.Text.Encoding.Unicode);
            }
            else
            {
                storedlist.Add("[" + ParameterName + "]=" + ValueToWrite);
                filedata = storedlist.ToArray();
                IEnumerable<string> stringenum = filedata as IEnumerable<string>;
                File.WriteAllLines(IniFilePath, stringenum, System.Text.Encoding.Unicode);
            }

        }

    }
}

/*
 * Keeps lines of the form [Name]=Value in a text file. WriteorCreateValueAndIni copies the file's
 * lines into a list, replaces the first matching line or appends a new one, and then rewrites the
 * whole file; when the file is missing it writes a one-line file instead.
 */
using System;
using System.IO;
using System.Text;

namespace Revit.GARRILOR
{
    internal static class FileRoutines
    {
        public static void CreateOrUpdateIni()
        {
        }

        /// <summary>
        /// Creates a new ini file if it does not exist. Then adds or updates a parameter and the value to write in the Ini file
        /// </summary>
        /// <param name="IniFilePath"></param>
        /// <param name="ParameterName"></param>
        /// <param name="ValueToWrite"></param>
        public static void WriteorCreateValueAndIni(string IniFilePath, string ParameterName, string ValueToWrite)
        {
            if (File.Exists(IniFilePath))
            {
                Array Lines = File.ReadAllLines(IniFilePath);
                System.Collections.Generic.List<string> FileLines = new System.Collections.Generic.List<string>();

                // string[] implements ICollection<string>, so the cast succeeds and the list gets
                // its own copy of every line; clearing Lines afterwards leaves that copy
                // untouched.
                FileLines.AddRange(Lines as System.Collections.Generic.ICollection<string>);
                Array.Clear(Lines, 0, Lines.Length);

                int PNum = -1;

                for (int i = 0; i <= FileLines.Count - 1; i++)
                {
                    // Matching is a substring test that stops at the first hit: with ParameterName
                    // "Ribbon", the line "x[Ribbon]=1" also matches, and any later duplicates stay
                    // as they are. A null name gives the key "[]=".
                    if (FileLines[i].Contains("[" + ParameterName + "]="))
                    {
                        PNum = i;
                        break;
                    }
                }


                if (PNum == -1)
                {
                    // Inserting at Count appends, so an empty file ends up holding just this one
                    // line.
                    FileLines.Insert(FileLines.Count, "[" + ParameterName + "]=" + ValueToWrite);
                }
                else
                {
                    FileLines[PNum] = "[" + ParameterName + "]=" + ValueToWrite;
                }

                Lines = FileLines.ToArray();

                System.Collections.Generic.IEnumerable<string> ToWrite = Lines as System.Collections.Generic.IEnumerable<string>;
                // The file is always rewritten as UTF-16 with a byte order mark, whatever its
                // earlier encoding was.
                File.WriteAllLines(IniFilePath, ToWrite, System.Text.Encoding.Unicode);
            }
            else
            {
                System.Collections.Generic.List<string> FileLines = new System.Collections.Generic.List<string>
                {
                    "[" + ParameterName + "]=" + ValueToWrite
                };
                Array Lines = FileLines.ToArray();

                System.Collections.Generic.IEnumerable<string> ToWrite = Lines as System.Collections.Generic.IEnumerable<string>;
                File.WriteAllLines(IniFilePath, ToWrite, System.Text.Encoding.Unicode);
            }
        }
    }
}

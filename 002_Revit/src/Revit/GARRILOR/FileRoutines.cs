using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

//*************************************************************************
//************* MANAGE ALL READING AND WRITING CONFIG/INI FILES ***********
//*************************************************************************
namespace Revit.GARRILOR
{
    /// <summary>
    /// Reads and writes "[Name]=Value" lines in plain text settings files; there are no sections,
    /// one line per parameter.
    /// </summary>
    static class FileRoutines
    {
        public static void CreateOrUpdateIni()
        {
        }
        /// <summary>
        /// Replaces the first line holding "[ParameterName]=" or appends one; the whole file is
        /// rewritten as UTF-16, whatever its earlier encoding.
        /// </summary>
        public static void WriteorCreateValueAndIni(String IniFilePath, String ParameterName, String ValueToWrite)
        {
            if (File.Exists(IniFilePath))
            {

                String[] tempArray = (File.ReadAllLines(IniFilePath));// read all existing lines to a temp list
                List<String> tempList = new List<string>();
                tempList.AddRange(tempArray);
                Array.Clear(tempArray,0,tempArray.Length);// clear temp array for use later
                
                int thisIndex;
                int indexToReplace = -1;

                for (thisIndex = 0; thisIndex <= tempList.Count - 1; thisIndex++)// look for a line containing the parameter name
                {
                    // Substring match, so a line such as "x[Name]=1" also counts, and only the
                    // first match is replaced.
                    if(tempList[thisIndex].Contains("[" + ParameterName +"]="))
                    {
                        indexToReplace = thisIndex;
                        break;
                    }
                }
                if(indexToReplace == -1)
                {
                    // Inserting at Count is an append; an empty existing file ends up with just
                    // this line.
                    tempList.Insert(tempList.Count, "[" + ParameterName +"]=" + ValueToWrite);// if no line found then create it at the end of the file
                }
                else
                {
                    tempList[indexToReplace] = "[" + ParameterName +"]=" + ValueToWrite;
                }

                tempArray = tempList.ToArray();// convert the list to an array
                IEnumerable<String> enumerableList = tempArray;
                // Overwrites the file in place; a failure midway can leave it partly written.
                File.WriteAllLines(IniFilePath, enumerableList, Encoding.Unicode);// write the array back to the file

            }
            else
            {
                // No file yet: it is created holding the single parameter line, and the folder
                // must already exist.
                List<String> tempList = new List<string>();
                tempList.Add( "[" + ParameterName +"]=" + ValueToWrite);
                String[] tempArray = tempList.ToArray();
                IEnumerable<String> enumerableList = tempArray;
                File.WriteAllLines(IniFilePath, enumerableList, Encoding.Unicode);// write the array back to the file
            }
        }
    }
}

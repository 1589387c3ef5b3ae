using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Helpers for the settings files kept under My Documents. Each entry is stored as one line of
    /// the form [Name]=Value.
    /// </summary>
    static class FileRoutines
    {

        public static void CreateOrUpdateIni()
        {

        }



        /// <summary>
        /// This function always uses uUnicode to write to the given IniFilePath file
        /// and will not write optional spaces around the equal sign of the parameter.
        /// </summary>
        /// <param name="IniFilePath"> Full path and file name of the Ini file.</param>
        /// <param name="ParameterName">The parameter to write to the Ini file.</param>
        /// <param name="ValueToWrite">The value to write to the Ini file.</param>
        public static void WriteorCreateValueAndIni(string IniFilePath, string ParameterName, string ValueToWrite)
        {
            

            Array TheFile;
            List<string> ListOfFileLines = new List<string>();
            if (File.Exists(IniFilePath))
            {
                   
                    //Read in the file
                    TheFile = File.ReadAllLines(IniFilePath);

                    //turn TheFile into a List, so it can have methods applicable to a List
                    ListOfFileLines.AddRange(TheFile as ICollection<string>);
      
                    //Cleaer memory of Array
                    Array.Clear(TheFile, 0, TheFile.Length);

                    //search the list to see if the parameter inti already there.
                    //Because -1 and 0 are valid indexes, initialize FoundIndex with -1
                    //this will be replaced by the index if ParameterName is found
                  
                    int i;
                    // Stays -1 when no line holds the key, so the code below appends instead of
                    // overwriting.
                    int FoundIndex = -1;
                     for (i = 0; i <= ListOfFileLines.Count - 1; i++)
                     {
                          // The match is a substring test on "[Name]=", so the first line that
                          // contains it anywhere is the one that gets replaced. Keys are not
                          // matched case-insensitively.
                          if (ListOfFileLines[i].Contains("[" + ParameterName + "]="))
                          {
                              FoundIndex = i;
                              break;
                          }
                      }
             

            // A missing key is appended as a new last line. An existing key is rewritten in place,
            // so the order of the other lines and every line that doesn't match stay as they were.
            if (FoundIndex == -1)
            {
                     //Doesn't contain it
                     //Append the Parameter=ValueToWrite to the end of File
                     ListOfFileLines.Insert(ListOfFileLines.Count, "[" + ParameterName + "]=" + ValueToWrite);   
            }
            else        //contains it
            {
                     ListOfFileLines[FoundIndex] = "[" + ParameterName + "]=" + ValueToWrite;
            }

            //operations to write back to the File.
            TheFile = ListOfFileLines.ToArray();
            IEnumerable<string> TheFileAsIEnumerable = TheFile as IEnumerable<string>;
            // The whole file is rewritten as UTF-16 with a byte order mark, whatever encoding it
            // was read in. With no spaces around '=', a later substring lookup still finds the
            // key.
            File.WriteAllLines(IniFilePath, TheFileAsIEnumerable, Encoding.Unicode);
            
        }
        else  //file doesn't exist
        {
            //create a one item list with the parameter and value and write it to the file
            ListOfFileLines.Add("[" + ParameterName + "]=" + ValueToWrite); 
            // A new file holds just this one entry. File.WriteAllLines throws if the folder
            // doesn't exist, so callers create it first.
            TheFile = ListOfFileLines.ToArray();
            IEnumerable<string> TheFileAsIEnumerable = TheFile as IEnumerable<string>;
            File.WriteAllLines(IniFilePath, TheFileAsIEnumerable, Encoding.Unicode);
        }



            
        }
    }
}

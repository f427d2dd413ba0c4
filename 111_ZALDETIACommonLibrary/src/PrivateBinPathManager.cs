/*
 * Appends directories to the current AppDomain's private probing path, recording each one in a
 * static set under a lock so a repeated path is appended only once.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class PrivateBinPathManager
    {
        private static object m_oPrivateBinPathLocker = new object(); 
        // AppDomain._PrivateBinPathSet is going to govern, the related path will be added onto HashSet.
        private static HashSet<String> m_oAddedToPrivateBinPath = new HashSet<String>();

        public static void AddPrivateBinPath(String Path)
        {
            // Upper-casing makes duplicate detection case-insensitive; the upper-cased text is
            // what gets appended.
            Path = Path.ToUpper();
            lock (m_oPrivateBinPathLocker)
            {
                if (!m_oAddedToPrivateBinPath.Contains(Path))
                {
                    AppDomain.CurrentDomain.AppendPrivatePath(Path);
                    m_oAddedToPrivateBinPath.Add(Path);
                }
            }
        }
    }
}

using System.Collections.Generic;

//This namespace is for all projects that deal with source code, development, support and testing

namespace WeltaRia
{
    /// <summary>
    /// A list of backup records for scripts.
    /// </summary>
    public class ScriptBackupList : List<ScriptBackup>
    {
        public ScriptBackupList() { }
            
    }
}

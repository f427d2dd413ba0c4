/*
 * Wraps a Windows Forms WebBrowser for a programming point, together with a list of file
 * extensions, a navigation-cancel flag, script-error suppression and scripts to run. The
 * constructor starts NavigateCanceled false, ScriptErrorsSuppressed true and ScriptsToExecute as a
 * new empty list.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    public class WebBrowserProgrammingPointInfo : BaseProgrammingPointParams
    {
        public bool NavigateCanceled { get; set; }
        /// <summary>
        /// The setter is private, so only the constructor assigns the browser.
        /// </summary>
        public WebBrowser WebBrowser { get; private set; }
        public List<string> FileExtensionsThatSpawnNewBrowser { get; set; }

        public bool ScriptErrorsSuppressed { get; set; }
        public List<string> ScriptsToExecute { get; set; }

        public WebBrowserProgrammingPointInfo(clsApplicationObject appObject, WebBrowser webBrowser, List<string> fileExtensionsThatSpawnNewBrowser)
            : base(appObject)
        {
            WebBrowser = webBrowser;
            this.FileExtensionsThatSpawnNewBrowser = fileExtensionsThatSpawnNewBrowser;
            this.NavigateCanceled = false;
            this.ScriptsToExecute = new List<string>();
            ScriptErrorsSuppressed = true;
        }
    }
}

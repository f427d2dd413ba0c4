using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    // Class:        PKScript
    //
    // Description:  This object contains all the information relating to a particular version of a PKScript
    // Properties:   Version        - The version of the PKScript object
    //               XMLFile        - The XML source file
    //
    //               NonCSScript    - The XML section of the file containing the non CS entry point functions
    //               CSScriptHooks  - A PKScriptHookList object containing a list of all the PKScriptHooks
    //                                associated with this version of the PKScript object.
    //               VirtualFunctions - A .NET List of VirtualFunction containing a list of all the 
    //                                  VirtualFunctions associted with this version of the PKScript object.
    public class PKScript
    {
        private string sVersion;
        private string sXMLFile;
        private string sNonCSScript;
        private PKScriptHookList oCSScriptHooks;
        private ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects.VirtualFunctionList oVirtualFunctions;
        private ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects.StoredProcedureList oStoredProcedures;

        public PKScript()
        {
            oCSScriptHooks = new PKScriptHookList();
            oVirtualFunctions = new ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects.VirtualFunctionList();
            oStoredProcedures = new ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects.StoredProcedureList();
        }

        public string Version
        {
            get { return sVersion; }
            set { sVersion = value; }
        }

        // This is used to convert the sVersion member
        // into an integer by first stripping out the
        // decimals and then converting the resulting string
        // into an int.  We can then use this when comparing
        // script versions and we will have a better result being
        // returned.
        public int NumericalVersion
        {
            get 
            {
                // Dots are stripped before the conversion, so "1.2.3" becomes "123" and yields
                // 123. Values that compare by this number must all use the same dotted layout.
                String sTmp = sVersion.Replace(".", "");

                try
                {
                    // Convert.ToInt32 throws on letters, spaces or values above int range. Any
                    // such failure is caught here.
                    return System.Convert.ToInt32(sTmp);
                }
                catch
                {
                    // -1 marks an unreadable version. It sorts below every version that parses.
                    return -1;
                }
            }
        }

        public string XMLFile
        {
            get { return sXMLFile; }
            set { sXMLFile = value; }
        }

        public string NonCSScript
        {
            get { return sNonCSScript; }
            set { sNonCSScript = value; }
        }

        public PKScriptHookList CSScriptHooks
        {
            get { return oCSScriptHooks; }
            set { oCSScriptHooks = value; }
        }

        public ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects.VirtualFunctionList VirtualFunctions
        {
            get { return oVirtualFunctions; }
            set { oVirtualFunctions = value; }
        }

        public ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects.StoredProcedureList StoredProcedures
        {
            get { return oStoredProcedures; }
            set { oStoredProcedures = value; }
        }



        // Function:    GenerateCompleteNonCSScript
        //
        // Description: Returns a complete version of the Non CS script containing
        //              the source XML data from the "design" script as well as
        //              the additional entry point functions that form a master
        //              template for all versions of PKScript.
        public string GenerateCompleteNonCSScript()
        {
            // Declare local string objects
            String completeNonCSScript;
            // Virtual functions are joined with a blank line between each. Stored procedures are
            // joined the same way, each one headed by a Case line. Each joined block goes straight
            // after its opening marker tag, ahead of whatever already follows that tag.
            String sVirtualFunctions;
            String sStoredProcedures;

            // First get the original script into the string that will be returned
            completeNonCSScript = sNonCSScript;

            // Clear the strings 
            sVirtualFunctions = "";
            // Both strings start empty. With empty collections, only a line break is inserted
            // after each marker.
            sStoredProcedures = "";

            // This section loops through each Function within
            // the collection and gets each script version to a
            // string.  It then inserts the new script into the original
            // complete Non CS script string.
            if (completeNonCSScript.IndexOf("<BOMGeneratorLogic_Functions>") >= 0)
            {
                // Loop through each Function in the collection.
                foreach (ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects.VirtualFunction oVirtualFunction in oVirtualFunctions)
                {
                    // If this is not the first script, add some spacing
                    // between the scripts.
                    if (oVirtualFunction != oVirtualFunctions[0])
                        sVirtualFunctions += "\r\n\r\n";

                    // Add the current script to the local string of scripts.
                    sVirtualFunctions += oVirtualFunction.Script;
                }

                // Insert the new complete script into the original complete script string
                completeNonCSScript = completeNonCSScript.Insert(completeNonCSScript.IndexOf("<BOMGeneratorLogic_Functions>") + "<BOMGeneratorLogic_Functions>".Length, "\r\n" + sVirtualFunctions);

            }

            // This section loops through each stored procedure within
            // the collection and gets each script version to a
            // string.  It then inserts the new script into the original
            // complete Non CS script string.
            if (completeNonCSScript.IndexOf("<BOMGeneratorLogic_StoredProcedures>") > 0)
            {
                // Loop through each stored procedure in the collection.
                foreach (ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects.StoredProcedure oStoredProcedure in oStoredProcedures)
                {
                    // If this is not teh first script, add some spacing beteen the scripts.
                    if (oStoredProcedure != oStoredProcedures[0])
                        sStoredProcedures += "\r\n\r\n";

                    // Add the current script to the local string of scripts.
                    sStoredProcedures += "Case \"" + oStoredProcedure.ProcedureIdentifier + "\"";
                    // For identifier "X" and script "S", this appends Case "X", a line break, then
                    // S.
                    sStoredProcedures += "\r\n" + oStoredProcedure.Script;
                }

                    // Insert the new complete script into the original complete script string
                completeNonCSScript = completeNonCSScript.Insert(completeNonCSScript.IndexOf("<BOMGeneratorLogic_StoredProcedures>") + "<BOMGeneratorLogic_StoredProcedures>".Length, "\r\n" + sStoredProcedures);
            }
            
                // Return the complete non CS script
            return completeNonCSScript;
        }
    }
}

using System;
using System.Collections.Generic;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    // Class:        PKScriptHook
    //
    // Description:  This class represents a single individual CS Script Hook
    //               for the PKScript engine.
    //
    // Public Interface:
    //      Name            - The name of this PKScriptHook
    //      Declaration     - The script from the XML file containing the BASE
    //                        script from the file.  Does not currently consider
    //                        the <!-- IfMOD_Object:moduleNumber --> sections
    //      ExistingScript  - This represents the CS script that exists within the
    //                        given BOM structure being edited.  The initial value 
    //                        of this is the <!-- IfMOD_Object:moduleNumber --> sections
    //                        matching the BOM modules.  Desired user changes are also 
    //                        implemented as part of this script text.
    //      
    // Internal Interface:
    //      CompleteScript  - This is the complete script that should be inserted into the
    //                        PKScript .NET assembly after compilation.  It is contructed
    //                        by combining the Declaration and ExistingScript to form a
    //                        valid resulting function for the PKScript engine.
    //
    //      XMLStartNodeName - The XML start node name built from Name
    //      XMLEndNodeName   - Same as XMLStartNodeName except for end nodes
    public class PKScriptHook
    {
        private String sName;
        private String sDeclaration;
        private string sExistingScript;

        public PKScriptHook()
            : base()
        {
        }

        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }

        public string Declaration
        {
            get { return sDeclaration; }
            set { sDeclaration = value; }
        }

        public string ExistingScript
        {
            get { return sExistingScript; }
            set { sExistingScript = value; }
        }

        /// <summary>
        /// Returns Declaration with the text between the CS_Script markers replaced by
        /// ExistingScript. If the marker is not found, Declaration comes back unchanged. A null
        /// Declaration throws on IndexOf.
        /// </summary>
        public string CompleteScript
        {
            get 
            {
                // Right now this is limited to only returning the basic script without
                // regard to the various existing script sections which should be added
                // such as property method scripts for partialbased and "Table" method scripts
                // for "DetailGrid" type xml files.  This will be handled by either adding
                // more sections to this script or additional PKScriptHooks that are not known
                // by this function and requires fromthe "building" function to add the required
                // PKScriptHook scripts sections together.

                // Get the script frompart design
                string completeScript = this.Declaration;

                // Check to see if this is a valid script.  If it contains the
                // string "'<CS_Script>" then we have a valid script that the
                // .NET PKScript engin can handle.  The data we want to add then is
                // inside this block.
                if (completeScript.IndexOf("'<CS_Script>") > 0)
                {
                    // First remove the default data inside the script containing the
                    // <CS_Script>...</CS_Script> tags.  Then insert the current ExistingScript
                    // between these tags.
                    completeScript = completeScript.Remove(completeScript.IndexOf("<CS_Script>") + "<CS_Script>".Length,
                                                            (completeScript.IndexOf("'</CS_Script>")
                                                                - (completeScript.IndexOf("<CS_Script>") + "<CS_Script>".Length)));
 
                    // Now insert the new section of script into the script between the tags
                    completeScript = completeScript.Insert(completeScript.IndexOf("'<CS_Script>") 
                                                                + "'<CS_Script>".Length, this.sExistingScript);
                }

                // Return this complete script version.
                return completeScript;
            }
        }

        /// <summary>
        /// For Name "Init" this gives "&lt;CSHook_Init&gt;". A null Name gives "&lt;CSHook_&gt;".
        /// </summary>
        public string XMLStartNodeName
        {
            get { return "<CSHook_" + this.sName + ">"; }
        }

        public string XMLEndNodeName
        {
            get { return "</CSHook_" + this.sName + ">"; }
        }

        public override string ToString()
        {
            return Name;
        }
    }



    // Class:        PKScriptHookList
    //
    // Description:  This class represents a collection of PKScriptHooks.
    //               It contains helper methods for working with such a collection
    //               as well as an Index property that can be passed a PKScriptHook's
    //               Name property value to return the PKScriptHook within the list.
    public class PKScriptHookList : SortableCollectionBase
    {

        public PKScriptHookList()
        {
            // This identifies the objects contained within
            // this collection.
            SortObjectType = typeof(PKScriptHook);
        }

        /// <summary>
        /// This is a linear scan using ordinal string equality. With duplicate names the first
        /// match wins. It returns -1 when no item matches.
        /// </summary>
        private int GetIndex(String PKScriptHookName)
        {

            int index = -1;

            // This finds the collection object
            // matching the search criteria and
            // returns its index.
            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].Name == PKScriptHookName)
                {
                    index = i;
                    break;
                }
            }

            return index;
        }

        // This is the wrapper function for the native
        // collection
        public PKScriptHook this[int index]
        {
            get { return (PKScriptHook)List[index]; }
            set { List[index] = value; }
        }

        // This is the custom code for this
        // collection object.
        public PKScriptHook this[String PKScriptHookName]
        {
            // An unknown name passes -1 to the int indexer. The underlying IList then throws
            // ArgumentOutOfRangeException instead of returning null.
            get { return this[this.GetIndex(PKScriptHookName)]; }
            set { this[this.GetIndex(PKScriptHookName)] = value; }
        }

        // This are the wrapper functions for the native
        // collection
        public int Add(PKScriptHook value)
        {
            return List.Add(value);
        }

        public void Remove(PKScriptHook value)
        {
            List.Remove(value);
        }

        public void Insert(int index, PKScriptHook value)
        {
            List.Insert(index, value);
        }

        public bool Contains(PKScriptHook value)
        {
            return List.Contains(value);
        }

        // This function checks to see if the collection
        // contains an object type PKScriptHook.  How we check this is first
        // by getting the index of this object type and then comparing that 
        // with NULL.  If the index we receive forthe specified object
        // returns NULL than we know the object is not in the collection
        // and return false, else return True if it is valid.
        public bool Contains(String PKScriptHookName)
        {
            // IndexOf is checked first, so the name indexer is only reached for a name that exists
            // and cannot throw here.
            if (this.IndexOf(PKScriptHookName) >= 0 &&
                this[PKScriptHookName] != null)
                return true;

            return false;
        }

        // This are the wrapper functions for the native
        // collection
        public int IndexOf(PKScriptHook value)
        {
            return List.IndexOf(value);
        }

        // This is custom the custom code for the collection
        public int IndexOf(String PKScriptHookName)
        {
            return GetIndex(PKScriptHookName);
        }

        // This is the wrapper function for the native
        // collection
        public void CopyTo(PKScriptHook[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }



    // Class:        PKScriptList
    //
    // Description:  This class represents a collection of PKScripts.
    //               It contains helper methods for working with such a collection
    //               as well as an Index property that can be passed a PKScript's
    //               Version property value to return the PKScript within the list.
    public class PKScriptList : SortableCollectionBase
    {

        public PKScriptList()
        {
            // This identifies the objects contained within
            // this collection.
            SortObjectType = typeof(PKScript);
        }



        /// <summary>
        /// The match is on the exact Version text, so "1.0" and "1.00" are different keys. The
        /// first duplicate wins, and a miss returns -1.
        /// </summary>
        private int GetIndex(String PKScriptVersion)
        {

            int index = -1;

            // This finds the collection object
            // matching the search criteria and
            // returns its index.
            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].Version == PKScriptVersion)
                {
                    index = i;
                    break;
                }
            }

            return index;
        }



        // This is the wrapper function for the native
        // collection
        public PKScript this[int index]
        {
            get { return (PKScript)List[index]; }
            set { List[index] = value; }
        }

        // This is the custom code for this
        // collection object.
        public PKScript this[String PKScriptVersion]
        {
            // An unknown version reaches List[-1], which throws ArgumentOutOfRangeException.
            get { return this[this.GetIndex(PKScriptVersion)]; }
            set { this[this.GetIndex(PKScriptVersion)] = value; }
        }



        // This are the wrapper functions for the native
        // collection
        public int Add(PKScript value)
        {
            return List.Add(value);
        }

        public void Remove(PKScript value)
        {
            List.Remove(value);
        }

        public void Insert(int index, PKScript value)
        {
            List.Insert(index, value);
        }

        public bool Contains(PKScript value)
        {
            return List.Contains(value);
        }

        // This function checks to see if the collection
        // contains an object type PKScript.  How we check this is first
        // by getting the index of this object type and then comparing that 
        // with NULL.  If the index we receive forthe specified object
        // returns NULL than we know the object is not in the collection
        // and return false, else return True if it is valid.
        public bool Contains(String PKScriptVersion)
        {
            // The index test runs first, so a missing version returns false instead of throwing.
            if (this.IndexOf(PKScriptVersion) >= 0 &&
                this[PKScriptVersion] != null)
                return true;

            return false;
        }

        // This are the wrapper functions for the native
        // collection
        public int IndexOf(PKScript value)
        {
            return List.IndexOf(value);
        }

        // This is custom the custom code for the collection
        public int IndexOf(String PKScriptVersion)
        {
            return GetIndex(PKScriptVersion);
        }

        // This is the wrapper function for the native
        // collection
        public void CopyTo(PKScript[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }
}

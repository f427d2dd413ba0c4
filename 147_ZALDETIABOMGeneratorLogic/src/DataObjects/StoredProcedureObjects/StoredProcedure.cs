/*
 * StoredProcedure holds an ID, name, procedure identifier, description and script text. The
 * default constructor fills each of them with an empty string; the copy constructor takes each
 * value from another instance.
 */
using System;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects
{
    public class StoredProcedure
    {
        private String sID;
        private String sName;
        private String sProcedureIdentifier;
        private String sDescription;
        private String sScript;

        public StoredProcedure()
            : base()
        {
            // Empty strings rather than null let PKScript.GenerateCompleteNonCSScript join
            // ProcedureIdentifier and Script into its Case text for a procedure whose fields were
            // never set.
            sID = "";
            sName = "";
            sProcedureIdentifier = "";
            sDescription = "";
            sScript = "";
        }

        /// <summary>
        /// This constructor does not chain to the default one, so any null field on the source
        /// stays null in the copy. Strings cannot be changed in place, so editing either object
        /// later does not affect the other.
        /// </summary>
        public StoredProcedure(StoredProcedure SourceStoredProcedure)
        {
            sID = SourceStoredProcedure.ID;
            sName = SourceStoredProcedure.Name;
            sProcedureIdentifier = SourceStoredProcedure.ProcedureIdentifier;
            sDescription = SourceStoredProcedure.Description;
            sScript = SourceStoredProcedure.Script;
        }

        public string ID
        {
            get { return sID; }
            set { sID = value; }
        }

        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }

        public string ProcedureIdentifier
        {
            get { return sProcedureIdentifier; }
            set { sProcedureIdentifier = value; }
        }

        public string Description
        {
            get { return sDescription; }
            set { sDescription = value; }
        }

        public string Script
        {
            get { return sScript; }
            set { sScript = value; }
        }
    }
}

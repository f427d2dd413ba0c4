using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Standardized interface to take advantage of automated data management API and actions. (e.g. load, save)
    /// </summary>
    [ObsoleteAttribute("This was created to aid with interactions a database but was never used.")]
    public interface IStandardSqlDataInteractionObject
    {
        /// <summary>
        /// Meant to be raised when the Connection property is given a new connection.
        /// </summary>
        event EventHandler ConnectionChanged;

        /// <summary>
        /// Database Connection
        /// </summary>
        System.Data.SqlClient.SqlConnection Connection
        {
            get;
            set;
        }

        /// <summary>
        /// Test to see if object exists in database
        /// </summary>
        bool ExistsInDatabase();

        /// <summary>
        /// Save object details to database independent of API responsibilities
        /// </summary>
        bool SaveToDatabase();

        /// <summary>
        /// Load object details from database independent of API responsibilities
        /// </summary>
        bool LoadFromDatabase();

    }
}

using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlClient;
using System.CodeDom;
using System.CodeDom.Compiler;
using System.ComponentModel;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Basic generic class for each drawing logic object, provides a set of basic functionality for generic languages.
    /// </summary>
    /// <typeparam name="T">The type of object to be precise about.</typeparam>
    public abstract class ADrawingLogicObject<T> where T : ADrawingLogicObject<T>
    {
        /// <summary>
        /// Create a clone of this value, figura a lot of the hard work out for itself, but can be overloaded
        /// to provide a higher level of control.
        /// </summary>
        /// <returns>A shallow clone of this value.</returns>
        public virtual T Clone()
        {
            // The base returns null; every subclass that gets cloned must override this, or
            // callers receive null instead of a copy.
            return null;
        }

        /// <summary>
        /// Create a deep clone of this value, figura a lot of the a hard work out for itself, but can be overloaded
        /// to provide a much higher level of control.
        /// </summary>
        /// <returns>A deep clone of this value.</returns>
        public virtual T DeepClone()
        {
            // Same rule as Clone: the base gives null, so DeepCopy code that calls DeepClone on a
            // type without an override stores null.
            return null;
        }

        /// <summary>
        /// Set this object's properties equal to the values found in the target source object, provides a framework for each 
        /// object to control its own branching copy operations, but can be overridden to provide a higher level of control if
        /// necessry.
        /// </summary>
        /// <param name="SourceObject">The source object to copyt the values from.</param>
        /// <returns>True if the copy was successful.</returns>
        public virtual bool Copy(T SourceObject)
        {
            // The base copies nothing and reports success, so overrides call it first and then
            // copy their own fields.
            return true;
        }

        /// <summary>
        /// Set this object's properties equal to the values found in the target source object, provides a framework for each 
        /// object to control its own branching deep copy operations, but can be overridden to provide a higher level of control if
        /// necessry.
        /// </summary>
        /// <param name="SourceObject">The source object to copyt the values from.</param>
        /// <returns>True if the copy was successful.</returns>
        public virtual bool DeepCopy(T SourceObject)
        {
            // The base deep copy does nothing and returns true; overrides do the real field
            // copying.
            return true;
        }
    }

    /// <summary>
    /// Object representing a drawing offset type, it extends the ADrawingLogicObject providing full functionality for
    /// basic support, database loading etc.
    /// </summary>
    public class DrawingOffsetType : ADrawingLogicObject<DrawingOffsetType>
    {
        #region Static Loading
        /// <summary>
        /// Loads all Drawing Offset types from the database.
        /// </summary>
        /// <param name="ConnectionString">Connection string to reach the target database</param>
        /// <returns>An array of all DrawingOffsetTypes in the database.</returns>
        public static DrawingOffsetType[] GetAllFromDatabase(string ConnectionString)
        {
            // Rows whose LoadFromReader returns false are skipped, so the result can be shorter
            // than the table.
            List<DrawingOffsetType> NewOffsetTypes = new List<DrawingOffsetType>();
            SqlConnection NewConnection = new SqlConnection(ConnectionString);
            NewConnection.Open();
            // The loader reads columns by name, so the table must provide ID, DisplayName,
            // BackendName and OffsetCatagory.
            SqlCommand NewCommand = new SqlCommand("SELECT * FROM DrawingOffsetTypes", NewConnection);
            SqlDataReader NewReader = NewCommand.ExecuteReader();
            while (NewReader.Read())
            {
                DrawingOffsetType NewOffsetType = new DrawingOffsetType();
                if (NewOffsetType.LoadFromReader(NewReader, ConnectionString))
                    NewOffsetTypes.Add(NewOffsetType);
            }
            NewConnection.Close();
            return NewOffsetTypes.ToArray();
        }

        /// <summary>
        /// Loads a single Drawing Offset type from the database.
        /// </summary>
        /// <param name="ConnectionString">Connection string to reach the target database</param>
        /// <param name="TargetID">The ID of the offset type to load</param>
        /// <returns>The DrawingOffsetType with the given ID.</returns>
        public static DrawingOffsetType GetFromDatabase(string ConnectionString, int TargetID)
        {
            // If no row matches TargetID, this default object comes back with ID -1 and empty
            // names rather than null.
            DrawingOffsetType RetVal = new DrawingOffsetType();
            SqlConnection NewConnection = new SqlConnection(ConnectionString);
            NewConnection.Open();
            SqlCommand NewCommand = new SqlCommand("SELECT * FROM DrawingOffsetTypes WHERE ID = " + TargetID, NewConnection);
            SqlDataReader NewReader = NewCommand.ExecuteReader();
            // If several rows share the ID, each one overwrites the last, and the final row wins.
            while (NewReader.Read())
            {
                RetVal.LoadFromReader(NewReader, ConnectionString);
            }
            NewConnection.Close();
            return RetVal;
        }
        #endregion
        #region Internal Data
        /// <summary>
        /// -1 means the type has not been loaded from a row.
        /// </summary>
        private int iID = -1;
        private string sDisplayName = "";
        private string sBackendName = "";
        private DrawingOffsetTypeCatagories oCatagory;
#endregion

        #region Functionality
        /// <summary>
        /// Set this object's properties equal to the values found in the target source object.
        /// </summary>
        /// <param name="SourceObject">The source object to copyt the values from.</param>
        /// <returns>True if the copy was successful.</returns>
        public override bool Copy(DrawingOffsetType SourceObject)
        {
            base.Copy(SourceObject);
            //Copy the internal parts
            iID = SourceObject.iID;
            sDisplayName = SourceObject.sDisplayName;
            sBackendName = SourceObject.sBackendName;
            oCatagory = SourceObject.oCatagory;
            return true;
        }

        /// <summary>
        /// Set this object's properties equal to the values found in the target source object as well as a deep clone of all 
        /// any objects it contains.
        /// </summary>
        /// <param name="SourceObject">The source object to copyt the values from.</param>
        /// <returns>True if the copy was successful.</returns>
        public override bool DeepCopy(DrawingOffsetType SourceObject)
        {
            base.DeepCopy(SourceObject);
            //Copy the internal parts
            iID = SourceObject.iID;
            sDisplayName = SourceObject.sDisplayName;
            sBackendName = SourceObject.sBackendName;
            // The category is a value, so this deep copy is field-for-field the same as Copy.
            oCatagory = SourceObject.oCatagory;
            return true;
        }
        #endregion

        #region Object Properties
        /// <summary>
        /// The ID corresponding to the offset, each unique ID should represent a unique offset.
        /// </summary>
        public int ID
        {
            get
            {
                return iID;
            }
            set
            {
                // The guard only skips an assignment that changes nothing; no event or flag
                // depends on it.
                if (iID != value)
                    iID = value;
            }
        }

        /// <summary>
        /// The name to display in the GUI
        /// </summary>
        public string DisplayName
        {
            get
            {
                return sDisplayName;
            }
            set
            {
                if (sDisplayName != value)
                    sDisplayName = value;
            }
        }

        /// <summary>
        /// The name to place in the script
        /// </summary>
        public string BackendName
        {
            get
            {
                return sBackendName;
            }
            set
            {
                if (sBackendName != value)
                    sBackendName = value;
            }
        }

        /// <summary>
        /// The catagory the offset type falls into
        /// </summary>
        public DrawingOffsetTypeCatagories Catagory
        {
            get
            {
                return oCatagory;
            }
            set
            {
                if (oCatagory != value)
                    oCatagory = value;
            }
        }
        #endregion

        #region Loading
        /// <summary>
        /// Load the object from an SQL Reader
        /// </summary>
        /// <param name="SourceReader">The reader positioned on the row to load.</param>
        /// <param name="ConnectionString">Connection string to reach the target database</param>
        /// <returns>True if the load was successful.</returns>
        public bool LoadFromReader(SqlDataReader SourceReader, string ConnectionString)
        {
            // A NULL in any of these columns makes GetInt32 or GetString throw instead of
            // returning false.
            ID = SourceReader.GetInt32(SourceReader.GetOrdinal("ID"));
            DisplayName = SourceReader.GetString(SourceReader.GetOrdinal("DisplayName"));
            BackendName = SourceReader.GetString(SourceReader.GetOrdinal("BackendName"));
            // The stored integer is cast straight to the enum, so a number with no named member
            // still loads as that raw value.
            Catagory = (DrawingOffsetTypeCatagories)SourceReader.GetInt32(SourceReader.GetOrdinal("OffsetCatagory"));
            return true;
        }
        #endregion
    }
}

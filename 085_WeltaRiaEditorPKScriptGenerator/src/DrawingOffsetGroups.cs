using System;
using System.Collections.Generic;
using System.Text;
using System.CodeDom;
using System.Data.SqlClient;
using System.ComponentModel;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// An offset group owns its offsets and cases; it is saved, loaded and removed as one unit with
    /// its child tables.
    /// </summary>
    public abstract class ADrawingOffsetGroup : ADrawingLogicObject<ADrawingOffsetGroup>
    {
        ///<summary>
        ///Represents an unset value for the ID member.
        ///</summary>
        public const int UNSET_ID = -1;
        #region Internal Data
        private int iID = -1;
        private string sName = "";
        private DrawingOffsetGroupType oGroupType;
        /// <summary>
        /// These lists are created once and never replaced; copy and load clear and refill them, so
        /// bound views keep the same instances.
        /// </summary>
        private BindingList<ADrawingOffset> oDrawingOffsets = new BindingList<ADrawingOffset>();
        private BindingList<DrawingOffsetCase> oDrawingOffsetCases = new BindingList<DrawingOffsetCase>();
        /// <summary>
        /// True makes the save delete the stored children and insert them again; false keeps the
        /// child IDs so rows are updated in place.
        /// </summary>
        private bool bCleanSave = true;
        #endregion

        #region Functionality
        /// <summary>
        /// Set this object's properties equal to the values found in the target source object.
        /// </summary>
        /// <param name="SourceObject">The source object to copyt the values from.</param>
        /// <returns>True if the copy was successful.</returns>
        public override bool Copy(ADrawingOffsetGroup SourceObject)
        {
            base.Copy(SourceObject);
            //Copy the internal parts
            iID = SourceObject.iID;
            sName = SourceObject.sName;
            oGroupType = SourceObject.oGroupType;

            //Clear the drawing offsets
            oDrawingOffsets.Clear();

            //Copy the references across.
            foreach (ADrawingOffset Offset in SourceObject.oDrawingOffsets)
            {
                // A shallow copy puts the same offset objects in both groups, so editing a value
                // in one changes the other.
                oDrawingOffsets.Add(Offset);
            }

            //Clear the drawing offset cases
            oDrawingOffsetCases.Clear();

            //Copy the references across.
            foreach (DrawingOffsetCase OffsetCase in SourceObject.oDrawingOffsetCases)
            {
                oDrawingOffsetCases.Add(OffsetCase);
            }
            return true;
        }

        /// <summary>
        /// Set this object's properties equal to the values found in the target source object as well as a deep clone of all 
        /// any objects it contains.
        /// </summary>
        /// <param name="SourceObject">The source object to copyt the values from.</param>
        /// <returns>True if the copy was successful.</returns>
        public override bool DeepCopy(ADrawingOffsetGroup SourceObject)
        {
            base.DeepCopy(SourceObject);
            //Copy the internal parts
            iID = SourceObject.iID;
            sName = SourceObject.sName;
            // The group type is shared by reference even in a deep copy.
            oGroupType = SourceObject.oGroupType;

            //Clear the drawing offsets
            oDrawingOffsets.Clear();

            //Deep copy the references across.
            foreach (ADrawingOffset Offset in SourceObject.oDrawingOffsets)
            {
                // Each offset is cloned through its own DeepClone, which in turn deep copies its
                // offset type.
                oDrawingOffsets.Add(Offset.DeepClone());
            }

            //Clear the drawing offset cases
            oDrawingOffsetCases.Clear();

            //Deep copy the references across.
            foreach (DrawingOffsetCase OffsetCase in SourceObject.oDrawingOffsetCases)
            {
                oDrawingOffsetCases.Add(OffsetCase.DeepClone());
            }
            return true;
        }
        #endregion

        #region Object Properties
        /// <summary>
        /// The unique database ID of the drawing offset group.
        /// </summary>
        public int ID
        {
            get
            {
                return iID;
            }
            set
            {
                if (iID != value)
                    iID = value;
            }
        }

        /// <summary>
        /// The name of the drawing offset group.
        /// </summary>
        public string Name
        {
            get
            {
                return sName;
            }
            set
            {
                if (sName != value)
                    sName = value;
            }
        }

        /// <summary>
        /// The type of group this specific offset group is for, the group type can be 'none' 'sp dc hinge' etc.
        /// </summary>
        public DrawingOffsetGroupType GroupType
        {
            get
            {
                return oGroupType;
            }
            set
            {
                if (oGroupType != value)
                    oGroupType = value;
            }
        }

        /// <summary>
        /// The list of drawing offsets in this group.
        /// </summary>
        public BindingList<ADrawingOffset> DrawingOffsets
        {
            get
            {
                return oDrawingOffsets;
            }
        }

        /// <summary>
        /// The list of cases for this group.
        /// </summary>
        public BindingList<DrawingOffsetCase> DrawingOffsetCases
        {
            get
            {
                return oDrawingOffsetCases;
            }
        }

        /// <summary>
        /// Gets/Sets the clean save value which determines if the children objects are cleaned on save, most of the times this
        /// is true, but in the case of default saving where temporary default groups are in place, it is false.
        /// </summary>
        public bool CleanSave
        {
            get
            {
                return bCleanSave;
            }
            set
            {
                if (bCleanSave != value)
                    bCleanSave = value;
            }
        }

        #region Private Helpers
        /// <summary>
        /// Gets the assigned drawing offsets for a given offset drawing group.
        /// </summary>
        /// <param name="ConnectionString">Connection string to reach the target database</param>
        /// <returns>The drawing offsets assigned to this group.</returns>
        private ADrawingOffset[] GetAssignedDrawingOffsets(string ConnectionString)
        {
            List<ADrawingOffset> NewOffsets = new List<ADrawingOffset>();
            SqlConnection NewConnection = new SqlConnection(ConnectionString);
            NewConnection.Open();
            // Offsets are read from the group link table; the ID of each row becomes the offset ID
            // used by later updates.
            SqlCommand NewCommand = new SqlCommand("SELECT * FROM DrawingOffsetGroupOffsets WHERE GroupID = " + ID, NewConnection);
            SqlDataReader NewReader = NewCommand.ExecuteReader();
            while (NewReader.Read())
            {
                DrawingOffset NewOffset = new DrawingOffset();
                if (NewOffset.LoadFromReader(NewReader, ConnectionString))
                {
                    NewOffsets.Add(NewOffset);
                }
            }
            NewConnection.Close();
            return NewOffsets.ToArray();
        }

        /// <summary>
        /// Gets the assigned drawing offset cases for a given offset drawing group.
        /// </summary>
        /// <param name="ConnectionString">Connection string to reach the target database</param>
        /// <returns>The drawing offset cases assigned to this group.</returns>
        private DrawingOffsetCase[] GetAssignedDrawingOffsetCases(string ConnectionString)
        {
            List<DrawingOffsetCase> NewCases = new List<DrawingOffsetCase>();
            SqlConnection NewConnection = new SqlConnection(ConnectionString);
            NewConnection.Open();
            SqlCommand NewCommand = new SqlCommand("SELECT * FROM DrawingOffsetGroupCases WHERE GroupID = " + ID, NewConnection);
            SqlDataReader NewReader = NewCommand.ExecuteReader();
            while (NewReader.Read())
            {
                DrawingOffsetCase NewCase = new DrawingOffsetCase();
                if (NewCase.LoadFromReader(NewReader, ConnectionString))
                {
                    NewCases.Add(NewCase);
                }
            }
            NewConnection.Close();
            return NewCases.ToArray();
        }
        #endregion
        #endregion

        #region Loading
        public bool LoadFromReader(SqlDataReader SourceReader, string ConnectionString)
        {
            ID = SourceReader.GetInt32(SourceReader.GetOrdinal("ID"));
            // Only Name can be NULL; in that case the previous name, empty by default, is kept.
            if (!SourceReader.IsDBNull(SourceReader.GetOrdinal("Name")))
            {
                Name = SourceReader.GetString(SourceReader.GetOrdinal("Name"));
            }
            GroupType = DrawingOffsetGroupType.GetFromDatabase(ConnectionString, SourceReader.GetInt32(SourceReader.GetOrdinal("GroupTypeID")));
            // Clearing before the refill means that reloading an object does not duplicate its
            // children.
            DrawingOffsets.Clear();

            foreach (ADrawingOffset O in GetAssignedDrawingOffsets(ConnectionString))
                DrawingOffsets.Add(O);

            DrawingOffsetCases.Clear();
            foreach (DrawingOffsetCase O in GetAssignedDrawingOffsetCases(ConnectionString))
                DrawingOffsetCases.Add(O);

            return true;
        }
        #endregion

        #region Saving
        public bool SaveToDatabase(string ConnectionString)
        {
            bool RetVal = true;
            SqlTransaction SaveTransaction = null;
            int OriginalID = ID;
            try
            {
                // Attempt to connect
                SqlConnection NewConnection = new SqlConnection(ConnectionString);
                //Open the connection to begin reading
                NewConnection.Open();
                SaveTransaction = NewConnection.BeginTransaction();
                //Prepare a new command
                SqlCommand NewCommand = null;

                //Always perform and exception safety insert (another database command from a different session wont cause this one to fail).
                if (ID == UNSET_ID)
                {
                    //type pattern for insert and sync new id externally:
                    NewCommand = new SqlCommand("INSERT INTO DrawingOffsetGroups (Name, GroupTypeID) VALUES (@Name, " + GroupType.ID + "); SELECT CAST(scope_identity() AS int)", NewConnection, SaveTransaction);
                    NewCommand.Parameters.AddWithValue("@Name", Name ?? String.Empty);
                    //Sync if inserted
                    ID = (int)NewCommand.ExecuteScalar();
                }
                else
                {
                    //type pattern for update, fall back to insert, else check for 0 rows affected for external need to sync new ID:
                    NewCommand = new SqlCommand("UPDATE DrawingOffsetGroups SET Name = @Name, GroupTypeID = " + GroupType.ID + " WHERE ID = " + ID, NewConnection, SaveTransaction);
                    NewCommand.Parameters.AddWithValue("@Name", Name ?? String.Empty);
                    //If nothing got inserted due to a race condition, return false so the external world can try the save again.
                    if (NewCommand.ExecuteNonQuery() <= 0)
                    {
                        RetVal = false;
                    }
                }

                // The delete has to run before the loop, because the loop below inserts new rows
                // for every child.
                if (CleanSave)
                {
                    //Remove all of the old drawing offsets
                    NewCommand = new SqlCommand("DELETE FROM DrawingOffsetGroupOffsets WHERE GroupID = " + ID, NewConnection, SaveTransaction);
                    NewCommand.ExecuteNonQuery();
                }
                
                //Smash through all of the drawing offsets
                foreach (ADrawingOffset DrawingOffset in DrawingOffsets)
                {
                    // Always clean insert the children.
                    if (CleanSave)
                        DrawingOffset.ID = ADrawingOffset.UNSET_ID;
                    //Check if we need to do a database insert.
                    if (DrawingOffset.ID == ADrawingOffset.UNSET_ID)
                    {
                        //type pattern for insert and sync new id externally:
                        NewCommand = new SqlCommand("INSERT INTO DrawingOffsetGroupOffsets (OffsetTypeID, GroupID, Value) VALUES (" + DrawingOffset.OffsetType.ID + ", " + ID + ", @Value); SELECT CAST(scope_identity() AS int)", NewConnection, SaveTransaction);
                        // Value is bound as a float parameter while the type and group IDs are
                        // joined into the SQL text.
                        NewCommand.Parameters.AddWithValue("@Value", DrawingOffset.Value);
                        //Sync if inserted
                        DrawingOffset.ID = (int)NewCommand.ExecuteScalar();
                    }
                    else
                    {
                        //type pattern for update, fall back to insert, else check for 0 rows affected for external need to sync new ID:
                        NewCommand = new SqlCommand("UPDATE DrawingOffsetGroupOffsets SET OffsetTypeID = " + DrawingOffset.OffsetType.ID + ", GroupID = " + ID + ", Value = @Value WHERE ID = " + DrawingOffset.ID, NewConnection, SaveTransaction);
                        NewCommand.Parameters.AddWithValue("@Value", DrawingOffset.Value);
                        //If nothing got inserted due to a race condition, return false so the external world can try the save again.
                        if (NewCommand.ExecuteNonQuery() <= 0)
                        {
                            RetVal = false;
                        }
                    }
                }

                if (CleanSave)
                {
                    //Remove all of the old drawing offset cases
                    NewCommand = new SqlCommand("DELETE FROM DrawingOffsetGroupCases WHERE GroupID = " + ID, NewConnection, SaveTransaction);
                    NewCommand.ExecuteNonQuery();
                }
                
                //Always clean insert the cases
                foreach (DrawingOffsetCase DrawingOffsetCase in DrawingOffsetCases)
                {
                    if (CleanSave)
                        DrawingOffsetCase.ID = -1;

                    // Cases mark unset with a literal -1 rather than a named constant, and the
                    // check must match the value set above.
                    if (DrawingOffsetCase.ID == -1)
                    {
                        //type pattern for insert and sync new id externally:
                        NewCommand = new SqlCommand("INSERT INTO DrawingOffsetGroupCases (GroupID, SeriesID, ProductTypeID, ShapeID, BaseProductTypeID, ProductConfigurationID) VALUES (" 
                            + ID + ", "
                            + DrawingOffsetCase.SeriesID + ", "
                            + Convert.ToInt32(DrawingOffsetCase.ProductType) + " ,"
                            + Convert.ToInt32(DrawingOffsetCase.Shape) + ", "
                            + Convert.ToInt32(DrawingOffsetCase.BaseProductType) + ", "
                            + Convert.ToInt32(DrawingOffsetCase.ProductConfiguration) + "); SELECT CAST(scope_identity() AS int)", NewConnection, SaveTransaction);
                        //Sync if inserted
                        DrawingOffsetCase.ID = (int)NewCommand.ExecuteScalar();
                    }
                    else
                    {
                        //type pattern for update, fall back to insert, else check for 0 rows affected for external need to sync new ID:
                        NewCommand = new SqlCommand("UPDATE DrawingOffsetGroupCases SET GroupID = " 
                            + ID + ", SeriesID = "
                            + DrawingOffsetCase.SeriesID + ", ProductTypeID = "
                            + Convert.ToInt32(DrawingOffsetCase.ProductType) + ", ShapeID = "
                            + Convert.ToInt32(DrawingOffsetCase.Shape) + ", BaseProductTypeID = "
                            + Convert.ToInt32(DrawingOffsetCase.BaseProductType) + ", ProductConfigurationID = "
                            + Convert.ToInt32(DrawingOffsetCase.ProductConfiguration) + " WHERE ID = " + DrawingOffsetCase.ID, NewConnection, SaveTransaction);
                        //If nothing got inserted due to a race condition, return false so the external world can try the save again.
                        if (NewCommand.ExecuteNonQuery() <= 0)
                        {
                            RetVal = false;
                        }
                    }
                }

                SaveTransaction.Commit();
                //Always close the connection
                NewConnection.Close();
            }
            catch
            {
                if (SaveTransaction != null)
                {
                    try
                    {
                        SaveTransaction.Rollback();
                    }
                    catch
                    {
                    }
                }
                ID = OriginalID;
                RetVal = false;
            }
            return RetVal;
        }

        public bool RemoveFromDatabase(string ConnectionString)
        {
            bool RetVal = true;
            try
            {
                // Attempt to connect
                SqlConnection NewConnection = new SqlConnection(ConnectionString);
                //Open the connection to begin reading
                NewConnection.Open();
                //Prepare a new command
                SqlCommand NewCommand = null;

                //Remove all of the drawing offset cases
                NewCommand = new SqlCommand("DELETE FROM DrawingOffsetGroupCases WHERE GroupID = " + ID, NewConnection);
                //A group may have no cases, so removing none is not a failure
                if (NewCommand.ExecuteNonQuery() < 0)
                {
                    RetVal = false;
                }
                //Remove all of the drawing offsets
                NewCommand = new SqlCommand("DELETE FROM DrawingOffsetGroupOffsets WHERE GroupID = " + ID, NewConnection);
                //A group may have no offsets, so removing none is not a failure
                if (NewCommand.ExecuteNonQuery() < 0)
                {
                    RetVal = false;
                }
                //Remove this drawing offset
                NewCommand = new SqlCommand("DELETE FROM DrawingOffsetGroups WHERE ID = " + ID, NewConnection);
                //If nothing was removed (particularly dangerous given the transactional nature) tell the user
                if (NewCommand.ExecuteNonQuery() <= 0)
                {
                    RetVal = false;
                }
                //Always close the connection
                NewConnection.Close();
            }
            catch
            {
                RetVal = false;
            }

            return RetVal;
        }
        #endregion
    }
    /// <summary>
    /// Object representing a drawing offset group, it extends the ADrawingOffsetGroup providing full functionality for
    /// basic support, database loading etc.
    /// </summary>
    public class DrawingOffsetGroup : ADrawingOffsetGroup
    {
        #region Static Loading
        /// <summary>
        /// Loads all Drawing Offset groups from the database.
        /// </summary>
        /// <param name="ConnectionString">Connection string to reach the target database</param>
        /// <returns>An array of all DrawingOffsetGroups in the database.</returns>
        public static DrawingOffsetGroup[] GetAllFromDatabase(string ConnectionString)
        {
            List<DrawingOffsetGroup> NewDrawingOffsetGroups = new List<DrawingOffsetGroup>();
            SqlConnection NewConnection = new SqlConnection(ConnectionString);
            NewConnection.Open();
            SqlCommand NewCommand = new SqlCommand("SELECT * FROM DrawingOffsetGroups", NewConnection);
            SqlDataReader NewReader = NewCommand.ExecuteReader();
            while (NewReader.Read())
            {
                // Each group load opens more connections for its type, its offsets and its cases
                // while this reader is still open.
                DrawingOffsetGroup NewGroup = new DrawingOffsetGroup();
                if (NewGroup.LoadFromReader(NewReader, ConnectionString))
                    NewDrawingOffsetGroups.Add(NewGroup);
            }
            NewConnection.Close();
            return NewDrawingOffsetGroups.ToArray();
        }

        /// <summary>
        /// Loads a single Drawing Offset group from the database.
        /// </summary>
        /// <param name="ConnectionString">Connection string to reach the target database</param>
        /// <param name="TargetID">The ID of the group to load</param>
        /// <returns>The DrawingOffsetGroup with the given ID.</returns>
        public static DrawingOffsetGroup GetFromDatabase(string ConnectionString, int TargetID)
        {
            // A missing ID yields an empty group with ID -1, which a later save would insert as a
            // new group.
            DrawingOffsetGroup RetVal = new DrawingOffsetGroup();
            SqlConnection NewConnection = new SqlConnection(ConnectionString);
            NewConnection.Open();
            SqlCommand NewCommand = new SqlCommand("SELECT * FROM DrawingOffsetGroups WHERE ID = " + TargetID, NewConnection);
            SqlDataReader NewReader = NewCommand.ExecuteReader();
            while (NewReader.Read())
            {
                RetVal.LoadFromReader(NewReader, ConnectionString);
            }
            NewConnection.Close();
            return RetVal;
        }

        /// <summary>
        /// Generates a new, totally false (awesome way to create dummy group).
        /// </summary>
        /// <param name="NewGroupType">The group type to base the new group on.</param>
        /// <returns>A new group with a zero offset for each offset type of the group type.</returns>
        public static DrawingOffsetGroup GenerateNewOffsetGroup(DrawingOffsetGroupType NewGroupType)
        {
            // The ID stays unset, so the first save inserts the group and every zero-valued
            // offset.
            DrawingOffsetGroup RetVal = new DrawingOffsetGroup();
            RetVal.Name = "New Group";
            RetVal.GroupType = NewGroupType;
            // One offset is added per type in the group type, each starting at 0.
            foreach (DrawingOffsetType Type in RetVal.GroupType.DrawingOffsetTypes)
            {
                DrawingOffset Offset = new DrawingOffset();
                Offset.OffsetType = Type;
                Offset.Value = 0;
                RetVal.DrawingOffsets.Add(Offset);
            }
            return RetVal;
        }
        #endregion

        #region Functionality
        /// <summary>
        /// Create a clone of this value, figura a lot of the hard work out for itself, but can be overloaded
        /// to provide a higher level of control.
        /// </summary>
        /// <returns>A shallow clone of this value.</returns>
        public override ADrawingOffsetGroup Clone()
        {
            DrawingOffsetGroup NewObject = new DrawingOffsetGroup();
            NewObject.Copy(this);
            return NewObject;
        }

        /// <summary>
        /// Create a deep clone of this value, figura a lot of the a hard work out for itself, but can be overloaded
        /// to provide a much higher level of control.
        /// </summary>
        /// <returns>A deep clone of this value.</returns>
        public override ADrawingOffsetGroup DeepClone()
        {
            DrawingOffsetGroup NewObject = new DrawingOffsetGroup();
            NewObject.DeepCopy(this);
            return NewObject;
        }
        #endregion
    }
}

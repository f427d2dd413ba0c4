using System;
using System.Collections.Generic;
using System.CodeDom;
using System.Data;
using System.Data.SqlClient;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Object for defining a single drawing offset, including the exact type of offset and its value.
    /// </summary>
    public abstract class ADrawingOffset : ADrawingLogicObject<ADrawingOffset>
    {
        ///<summary>
        /// Represents an unset value for the ID member.
        ///</summary>
        public const int UNSET_ID = -1;
        #region Internal Data
        /// <summary>
        /// UNSET_ID (-1) marks an offset not yet stored; the group save inserts these and updates
        /// the rest.
        /// </summary>
        private int iID = -1;
        private DrawingOffsetType oOffsetType;
        private float fValue;
#endregion

        #region Functionality
        /// <summary>
        /// Set this object's properties equal to the values found in the target source object.
        /// </summary>
        /// <param name="SourceObject">The source object to copyt the values from.</param>
        /// <returns>True if the copy was successful.</returns>
        public override bool Copy(ADrawingOffset SourceObject)
        {
            base.Copy(SourceObject);
            //Copy the internal parts
            iID = SourceObject.ID;
            // Shallow copy: both offsets share the same DrawingOffsetType instance.
            oOffsetType = SourceObject.oOffsetType;
            fValue = SourceObject.fValue;
            return true;
        }

        /// <summary>
        /// Set this object's properties equal to the values found in the target source object as well as a deep clone of all 
        /// any objects it contains.
        /// </summary>
        /// <param name="SourceObject">The source object to copyt the values from.</param>
        /// <returns>True if the copy was successful.</returns>
        public override bool DeepCopy(ADrawingOffset SourceObject)
        {
            base.DeepCopy(SourceObject);
            //Deep copy the internal parts
            iID = SourceObject.ID;
            // DrawingOffsetType does not override DeepClone, so the base returns null and the copy
            // ends up with no offset type. A null source type throws here.
            oOffsetType = SourceObject.oOffsetType.DeepClone();
            fValue = SourceObject.fValue;
            return true;
        }
        #endregion

        #region Object Properties
        /// <summary>
        /// The ID of the drawing offset which corresponds to a single offset in Finesse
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
        /// The type of offset to use.
        /// </summary>
        public DrawingOffsetType OffsetType
        {
            get
            {
                return oOffsetType;
            }
            set
            {
                if (oOffsetType != value)
                    oOffsetType = value;
            }
        }

        /// <summary>
        /// The value to apply to the offset in the current configuration, this is an abstract representation pushing the
        /// question about absolute or relative to the user and the platform handling each class (drawong offset vs drawing offset 
        /// sets)
        /// </summary>
        public float Value
        {
            get
            {
                return fValue;
            }
            set
            {
                if (fValue != value)
                    fValue = value;
            }
        }
        #endregion

        #region Loading
        public bool LoadFromReader(SqlDataReader SourceReader, string ConnectionString)
        {
            ID = SourceReader.GetInt32(SourceReader.GetOrdinal("ID"));
            // Each row opens another connection to fetch its type while the caller's reader is
            // still open.
            OffsetType = DrawingOffsetType.GetFromDatabase(ConnectionString, SourceReader.GetInt32(SourceReader.GetOrdinal("OffsetTypeID")));
            // The column is read as double and narrowed to float, so precision beyond float is
            // lost.
            Value = (float)SourceReader.GetDouble(SourceReader.GetOrdinal("Value"));

            return true;
        }
        #endregion
    }

    /// <summary>
    /// Object representing a drawing offset, it extends the ADrawingOffset providing full functionality for
    /// basic support, database loading etc.
    /// </summary>
    public class DrawingOffset : ADrawingOffset
    {
        #region Static Loading
        /// <summary>
        /// Loads all Drawing Offsets from the database.
        /// </summary>
        /// <param name="ConnectionString">Connection string to reach the target database</param>
        /// <returns>An array of all DrawingOffsets in the database.</returns>
        public static DrawingOffset[] GetAllFromDatabase(string ConnectionString)
        {
            List<DrawingOffset> NewDrawingOffsets = new List<DrawingOffset>();
            SqlConnection NewConnection = new SqlConnection(ConnectionString);
            NewConnection.Open();
            SqlCommand NewCommand = new SqlCommand("SELECT * FROM DrawingOffsets", NewConnection);
            SqlDataReader NewReader = NewCommand.ExecuteReader();
            while (NewReader.Read())
            {
                // Offset rows always come back from LoadFromReader as true, so each row is added.
                DrawingOffset NewOffsetType = new DrawingOffset();
                if (NewOffsetType.LoadFromReader(NewReader, ConnectionString))
                    NewDrawingOffsets.Add(NewOffsetType);
            }
            NewConnection.Close();
            return NewDrawingOffsets.ToArray();
        }

        /// <summary>
        /// Loads a single Drawing Offset from the database.
        /// </summary>
        /// <param name="ConnectionString">Connection string to reach the target database</param>
        /// <param name="TargetID">The ID of the offset to load</param>
        /// <returns>The DrawingOffset with the given ID.</returns>
        public static DrawingOffset GetFromDatabase(string ConnectionString, int TargetID)
        {
            // A missing ID yields an offset with ID -1 and a null OffsetType rather than null.
            DrawingOffset RetVal = new DrawingOffset();
            SqlConnection NewConnection = new SqlConnection(ConnectionString);
            NewConnection.Open();
            SqlCommand NewCommand = new SqlCommand("SELECT * FROM DrawingOffsets WHERE ID = " + TargetID, NewConnection);
            SqlDataReader NewReader = NewCommand.ExecuteReader();
            while (NewReader.Read())
            {
                RetVal.LoadFromReader(NewReader, ConnectionString);
            }
            NewConnection.Close();
            return RetVal;
        }
        #endregion

        #region Functionality
        /// <summary>
        /// Create a clone of this value, figura a lot of the hard work out for itself, but can be overloaded
        /// to provide a higher level of control.
        /// </summary>
        /// <returns>A shallow clone of this value.</returns>
        public override ADrawingOffset Clone()
        {
            // Clone goes through Copy so the offset type stays shared with the source.
            DrawingOffset NewObject = new DrawingOffset();
            NewObject.Copy(this);
            return NewObject;
        }

        /// <summary>
        /// Create a deep clone of this value, figura a lot of the a hard work out for itself, but can be overloaded
        /// to provide a much higher level of control.
        /// </summary>
        /// <returns>A deep clone of this value.</returns>
        public override ADrawingOffset DeepClone()
        {
            DrawingOffset NewObject = new DrawingOffset();
            NewObject.DeepCopy(this);
            return NewObject;
        }
        #endregion
    }
}

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Data.SqlClient;
using System.Drawing;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Contain the data structures for calculating special
    /// drawing offsets. 
    /// </summary>
    public class DrawingOffsetGroupType
    {
        /// <summary>
        /// Load all of the drawing offset subclasses from the database.
        /// </summary>
        /// <param name="ConnectionString">The connection string to talk to the ParadigmPlus DB</param>
        public static DrawingOffsetGroupType[] GetAllFromDatabase(string ConnectionString)
        {
            // A row is added only when LoadFromReader returns true, which the shown loader always
            // does.
            List<DrawingOffsetGroupType> drawingOffsetGroupTypesReturn = new List<DrawingOffsetGroupType>();


            SqlConnection ppConnection = new SqlConnection(ConnectionString);
            // Each group loaded below opens its own connection for its offset types while this one
            // stays open.
            ppConnection.Open();

            SqlCommand ppComm = new SqlCommand("SELECT * FROM DrawingOffsetGroupTypes", ppConnection);
            SqlDataReader ppReader = ppComm.ExecuteReader();

            while (ppReader.Read())
            {
                DrawingOffsetGroupType tempFromDatabase = new DrawingOffsetGroupType();

                if (tempFromDatabase.LoadFromReader(ppReader, ConnectionString))
                    drawingOffsetGroupTypesReturn.Add(tempFromDatabase);
            }

            // An exception before this point leaves the reader and connection open.
            ppConnection.Close();

            return drawingOffsetGroupTypesReturn.ToArray();
        }

        /// <summary>
        /// With no matching row, a new instance is returned with ID -1 and an empty name rather
        /// than null.
        /// </summary>
        public static DrawingOffsetGroupType GetFromDatabase(string ConnectionString, int TargetID)
        {
            DrawingOffsetGroupType newType = new DrawingOffsetGroupType();

            SqlConnection ppConnection = new SqlConnection(ConnectionString);
            ppConnection.Open();

            SqlCommand ppComm = new SqlCommand("SELECT * FROM DrawingOffsetGroupTypes WHERE ID = @TargetID", ppConnection);
            ppComm.Parameters.AddWithValue("@TargetID", TargetID);
            SqlDataReader ppReader = ppComm.ExecuteReader();

            // When several rows match, the last one loaded wins.
            while (ppReader.Read())
            {
                newType.LoadFromReader(ppReader, ConnectionString);
            }

            ppConnection.Close();


            return newType;
        }

        /// <summary>
        /// The ID of the Group
        /// </summary>
        private int iID = -1;

        /// <summary>
        /// The name of the Drawing Offset Group Type
        /// </summary>
        private string sName = "";

        /// <summary>
        /// The drawing offset types this group type points to
        /// </summary>
        private BindingList<DrawingOffsetType> oDrawingOffsetTypes = new BindingList<DrawingOffsetType>();

        /// <summary>
        /// Default Constructor
        /// </summary>
        public DrawingOffsetGroupType()
        {

        }

        /// <summary>
        /// The list of assigned Drawing Offset Types.
        /// </summary>
        public BindingList<DrawingOffsetType> DrawingOffsetTypes
        {
            get
            {
                return oDrawingOffsetTypes;
            }
        }

        /// <summary>
        /// Load the drawing offset types assigned to this group.
        /// </summary>
        /// <param name="ConnectionString">The connection string to talk to the Paradigm DB</param>
       private DrawingOffsetType[] GetAssignedDrawingOffsetTypes(string ConnectionString)
        {
            List<DrawingOffsetType> assignedDrawingOffsetTypes = new List<DrawingOffsetType>();

            SqlConnection ppConnection = new SqlConnection(ConnectionString);
            ppConnection.Open();

            SqlCommand ppComm = new SqlCommand("SELECT * FROM DrawingOffsetTypes INNER JOIN DrawingOffsetGroupTypeToDrawingOffsetType ON " +
                                                    "(DrawingOffsetTypes.ID = DrawingOffsetGroupTypeToDrawingOffsetType.OffsetTypeID)" + 
                                                    " WHERE GroupTypeID = @GroupTypeID", ppConnection);
            // ID must already be set from the reader, or the query runs with -1 and returns
            // nothing.
            ppComm.Parameters.AddWithValue("@GroupTypeID", this.ID);
            SqlDataReader ppReader = ppComm.ExecuteReader();

            while (ppReader.Read())
            {
                DrawingOffsetType tempFromDatabase = new DrawingOffsetType();

                if (tempFromDatabase.LoadFromReader(ppReader, ConnectionString))
                    assignedDrawingOffsetTypes.Add(tempFromDatabase);
            }

            ppConnection.Close();

            return assignedDrawingOffsetTypes.ToArray();
        }

        /// <summary>
        /// Convert the offsets to a dictionary 
        /// </summary>
        public Dictionary<DrawingOffsetTypeCatagories, List<DrawingOffsetType>> GetCatagorizedDrawingOffsetTypes()
        {
            // Glass offsets go in first, then DLO offsets, then the rest in the order they were
            // first met, because Dictionary enumeration follows insertion order when nothing is
            // removed.
            Dictionary<DrawingOffsetTypeCatagories, List<DrawingOffsetType>> typesReturn = new Dictionary<DrawingOffsetTypeCatagories,List<DrawingOffsetType>>();
            Dictionary<DrawingOffsetTypeCatagories, List<DrawingOffsetType>> unsortedTypes = new Dictionary<DrawingOffsetTypeCatagories, List<DrawingOffsetType>>();


            foreach (DrawingOffsetType entry in DrawingOffsetTypes)
            {
                if (unsortedTypes.ContainsKey(entry.Catagory))
                {
                    unsortedTypes[entry.Catagory].Add(entry);
                }
                else
                {
                    unsortedTypes.Add(entry.Catagory, new List<DrawingOffsetType>());
                    unsortedTypes[entry.Catagory].Add(entry);
                }
            }


            //Make sure we keep them sorted correctly
            if (unsortedTypes.ContainsKey(DrawingOffsetTypeCatagories.GlassOffset))
                typesReturn.Add(DrawingOffsetTypeCatagories.GlassOffset, unsortedTypes[DrawingOffsetTypeCatagories.GlassOffset]);

            if (unsortedTypes.ContainsKey(DrawingOffsetTypeCatagories.DLOOffset))
                typesReturn.Add(DrawingOffsetTypeCatagories.DLOOffset, unsortedTypes[DrawingOffsetTypeCatagories.DLOOffset]);

            foreach (KeyValuePair<DrawingOffsetTypeCatagories, List<DrawingOffsetType>> entry in unsortedTypes)
            {
                switch (entry.Key)
                {
                    // Glass and DLO offsets are skipped here because they were already added
                    // above; adding them again would throw a duplicate-key exception.
                    case DrawingOffsetTypeCatagories.GlassOffset:
                        break;
                    case DrawingOffsetTypeCatagories.DLOOffset:
                        break;
                    default:
                        typesReturn.Add(entry.Key, entry.Value);
                        break;
                }
            }



            return typesReturn;
        }

        /// <summary>
        /// Gets the ID of the group
        /// </summary>
        public int ID
        {
            get
            {
                return iID;
            }
            set
            {
                // The comparison only skips a same-value write; no change event is raised.
                if (iID != value)
                {
                    iID = value;
                }
            }
        }

        /// <summary>
        /// Gets the Name of the Drawing Offset Group Type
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
                {
                    sName = value;
                }
            }
        }

        /// <summary>
        /// The Help Image Associated with this drawing offset group type
        /// </summary>
        private Image oImage;
        public Image Image
        {
            get
            {
                return oImage;
            }
            set
            {
                if (oImage != value)
                {
                    oImage = value;
                }
            }
        }

        /// <summary>
        /// Load the binary image from the database and represent it as
        /// an Image class
        /// </summary>
        /// <param name="SourceReader">Source Reader of the type DrawingOffsetGroups</param>
        /// <returns>The Image representation</returns>
        private Image LoadImageFromDatabase(SqlDataReader SourceReader)
        {
            //Write the OLE Stream
            byte[] bConvert = (byte[])SourceReader["HelpImage"];

            //Create a memory stream
            System.IO.MemoryStream theStream = new System.IO.MemoryStream(bConvert);

            //return the image as converted from the stream
            return Image.FromStream(theStream);

        }

        /// <summary>
        /// Load the definition from the provided reader
        /// </summary>
        /// <param name="SourceReader">SqlDataReader which reads from the DrawOffsetGroupTypes table</param>
        /// <returns>True if the element was loaded from the database</returns>
        public bool LoadFromReader(SqlDataReader SourceReader, string ConnectionString)
        {
            //Load all of the parameters
            this.ID = SourceReader.GetInt32(SourceReader.GetOrdinal("ID"));
            // GetString throws on a NULL Name.
            this.Name = SourceReader.GetString(SourceReader.GetOrdinal("Name"));

            // Without a help image the previous Image is left in place rather than cleared.
            if (!SourceReader.IsDBNull(SourceReader.GetOrdinal("HelpImage")))
            {
                // Image.FromStream needs its stream to stay open for the life of the image, so the
                // memory stream must not be disposed.
                this.Image = LoadImageFromDatabase(SourceReader);
            }

            // Cleared before reloading so that loading the same instance again does not duplicate
            // offset types.
            this.DrawingOffsetTypes.Clear();
            foreach (DrawingOffsetType CurrentDrawingOffset in GetAssignedDrawingOffsetTypes(ConnectionString))
            {
                this.DrawingOffsetTypes.Add(CurrentDrawingOffset);
            }

            return true;
        }
    }

    /// <summary>
    /// Represents an event that the lookup type had occured
    /// </summary>
    public class LookupErrorOccuredEventArgs : EventArgs
    {
        private string sErrorMessage = "";

        public LookupErrorOccuredEventArgs(string NewErrorMesssage)
        {
            ErrorMessage = NewErrorMesssage;
        }

        public string ErrorMessage
        {
            get
            {
                return sErrorMessage;
            }
            protected set
            {
                if (sErrorMessage != value)
                {
                    sErrorMessage = value;
                }
            }
        }
    }
}

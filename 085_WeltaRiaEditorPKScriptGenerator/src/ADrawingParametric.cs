using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlClient;
using System.Data;
using System.ComponentModel;
using System.Drawing;
using System.IO;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// This is a bindable parametric drawing. Each specific property raises its own event and then
    /// PropertyChanged, and only when the value actually changes.
    /// </summary>
    public abstract class ADrawingParametric : INotifyPropertyChanged
    {
        #region Property Backers

        /// <summary>
        /// An ID of -1 marks an object that was never filled from a database row.
        /// </summary>
        private int iID = -1;
        private String sName = "";
        private String sBackendName = "";
        /// <summary>
        /// The list is created once and the property exposes no setter, so callers fill this same
        /// instance rather than replacing it.
        /// </summary>
        private BindingList<ADrawingParametricParameter> oParameters = new BindingList<ADrawingParametricParameter>();
        private Image oIllustration = null;

        #endregion

        #region Public Events

        public event PropertyChangedEventHandler PropertyChanged;

        public event EventHandler IDChanged;
        public event EventHandler NameChanged;
        public event EventHandler BackendNameChanged;
        public event EventHandler IllustrationChanged;

        #endregion

        #region Constructor

        public ADrawingParametric()
            : base()
        {
        }

        #endregion

        #region Functionality Methods

        /// <summary>
        /// Gets all of the instances of the particular type of parametric drawing from the database.
        /// </summary>
        /// <param name="SourceConnectionString">The target source to use for establishing the database connection.</param>
        /// <returns>An array of all of the instances of the particular type of parametric drawing from the database.</returns>
        public static ADrawingParametric[] GetAllFromDatabase(string SourceConnectionString)
        {
            // Rows arrive sorted by Name, and the returned array keeps that order.
            List<ADrawingParametric> oReturnList = new List<ADrawingParametric>();

            //Create the connection to the database
            SqlConnection oConn = new SqlConnection(SourceConnectionString);
            oConn.Open();

            //Build the command object for the SQL
            SqlCommand oCmd = new SqlCommand("SELECT * FROM DrawingParametrics ORDER BY Name", oConn);
            SqlDataReader oDR = oCmd.ExecuteReader();

            //Loop through each database record in the results
            while (oDR.Read())
            {
                // Every row becomes the concrete DrawingParametric type, whatever the table holds.
                DrawingParametric oLocalData = new DrawingParametric();
                oLocalData.ID = oDR.GetInt32(oDR.GetOrdinal("ID"));
                oLocalData.Name = oDR.GetString(oDR.GetOrdinal("Name"));
                oLocalData.BackendName = oDR.GetString(oDR.GetOrdinal("BackendName"));
                oLocalData.Illustration = oLocalData.LoadImageFromDatabase(oDR);

                // Parameters are fetched through the connection string, separately from this
                // connection. That lets them load while this reader is still open on its own
                // connection.
                foreach (DrawingParametricParameter oLocalParameter in ADrawingParametricParameter.GetAllFromDatabase(SourceConnectionString, oLocalData))
                {
                    oLocalData.Parameters.Add(oLocalParameter);
                }

                //Add this record to the list of related DTOs 
                // for all of the particular type of parametric drawing
                oReturnList.Add(oLocalData);
            }

            oConn.Close();

            //Return an array of all of the particular type of parametric drawing
            return oReturnList.ToArray();
        }

        /// <summary>
        /// Gets a specific instance of the particular type of parametric drawing from the database.
        /// </summary>
        /// <param name="SourceConnectionString">The target source to use for establishing the database connection.</param>
        /// <param name="TargetID">The ID of the particular parametric drawing to get.</param>
        /// <returns>A specific instance of the particular type of parametric drawing from the database.</returns>
        public static ADrawingParametric GetFromDatabase(string SourceConnectionString, int TargetID)
        {
            // If no row matches TargetID, this empty object is returned unchanged: ID -1, empty
            // Name and BackendName, no Illustration and no Parameters. It never returns null.
            DrawingParametric oReturnObject = new DrawingParametric();

            //Create the connection to the database
            SqlConnection oConn = new SqlConnection(SourceConnectionString);
            oConn.Open();

            //Build the command object for the SQL
            SqlCommand oCmd = new SqlCommand("SELECT * FROM DrawingParametrics WHERE ID = " + TargetID.ToString(), oConn);
            // SingleRow means the loop body runs at most once, even though it is written as a
            // loop.
            SqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.SingleRow);

            //Loop through each database record in the results
            while (oDR.Read())
            {
                // GetString throws if Name or BackendName is NULL in the row, and GetInt32 does
                // the same for ID.
                oReturnObject.ID = oDR.GetInt32(oDR.GetOrdinal("ID"));
                oReturnObject.Name = oDR.GetString(oDR.GetOrdinal("Name"));
                oReturnObject.BackendName = oDR.GetString(oDR.GetOrdinal("BackendName"));
                oReturnObject.Illustration = oReturnObject.LoadImageFromDatabase(oDR);

                //Loop through all of the parameters related to this parametric drawing.
                foreach (DrawingParametricParameter oLocalParameter in ADrawingParametricParameter.GetAllFromDatabase(SourceConnectionString, oReturnObject))
                {
                    //Add the parameter to the list associated with this particular parametric drawing
                    oReturnObject.Parameters.Add(oLocalParameter);
                }
            }

            oConn.Close();

            return oReturnObject;
        }

        /// <summary>
        /// Reads the SqlDataReader to get Image from Database.
        /// </summary>
        /// <param name="SourceReader">SqlDataReader that contains the data for this DTO.</param>
        /// <returns>An image that is,  "Illustration".</returns>
        private Image LoadImageFromDatabase(SqlDataReader SourceReader)
        {
            // A NULL Image column gives a null Illustration and does not throw.
            if (SourceReader["Image"] != DBNull.Value)
            {
                byte[] oImageData = (byte[])SourceReader["Image"];
                // The stream is deliberately left open. GDI+ needs the source stream for as long
                // as the Image returned by Image.FromStream is in use.
                MemoryStream oImageStream = new MemoryStream(oImageData);

                // Bytes that are not a valid image make Image.FromStream throw, and that aborts
                // the whole load.
                return Image.FromStream(oImageStream);
            }

            return null;
        }

        /// <summary>
        /// Gets all of the Parametric Drawing Rules associated to this DTO.
        /// </summary>
        /// <returns>An array of Parametric DrawingRules associated to this DTO based on parameter values.</returns>
        [Obsolete("This method should not be used.  Instead look at the Parameters property.")]
        public virtual ADrawingRule[] GetAssociatedDrawingRules()
        {
            //Not meant to be used.
            return new ADrawingRule[]{};
        }

        /// <summary>
        /// Saves the Parameter to the particular type of Parametric Drawing association to the database.
        /// </summary>
        /// <param name="SourceConnectionString">The target source to use for establishing the database connection.</param>
        /// <returns>True if saving the DrawingParametricParameters is successful.</returns>
        public virtual bool SaveDrawingParameterAssociations(string SourceConnectionString)
        {
            // Any exception, whether from opening, deleting or inserting, is caught and reported
            // only as false.
            bool oSuccessful = true;

            //Build the connection
            SqlConnection oConn = null;
            try
            {
                oConn = new SqlConnection(SourceConnectionString);
                oConn.Open();
                SqlTransaction oTrans = oConn.BeginTransaction();

                //Build the delete command
                SqlCommand oDeleteCmd = new SqlCommand("DELETE FROM DrawingParametricToDrawingParametricParameter WHERE DrawingParametricID = " + this.ID.ToString(), oConn, oTrans);
                oDeleteCmd.ExecuteNonQuery();

                //Build the insert command
                string oStrSQL = "INSERT INTO DrawingParametricToDrawingParametricParameter (DrawingParametricID, DrawingParametricParameterID) ";
                // This builds a single INSERT ... SELECT with one SELECT per parameter. For ID 7
                // with parameters 3 and 5 the text is "INSERT INTO ... SELECT 7, 3 UNION SELECT 7,
                // 5".
                for (int i = 0; i < this.Parameters.Count; i++)
                {
                    if (i > 0)
                    {
                        // UNION, not UNION ALL, drops duplicate rows, so a parameter listed twice
                        // is inserted only once.
                        oStrSQL += "UNION ";
                    }

                    oStrSQL += "SELECT " + this.ID.ToString()  + ", " + this.Parameters[i].ID + " ";
                }

                if (this.Parameters.Count > 0)
                {
                    SqlCommand oInsertCmd = new SqlCommand(oStrSQL, oConn, oTrans);
                    // If the insert reports no affected rows, the result is false and the delete
                    // above is rolled back.
                    if (oInsertCmd.ExecuteNonQuery() <= 0)
                    {
                        oSuccessful = false;
                    }
                }

                if (oSuccessful)
                {
                    oTrans.Commit();
                }
                else
                {
                    oTrans.Rollback();
                }

                oConn.Close();
            }
            catch
            {
                oSuccessful = false;
                if (oConn != null)
                {
                    oConn.Close();
                }
            }

            return oSuccessful;
        }

        #endregion

        #region  Event Invocators

        /// <summary>
        /// Each invocator checks for null so that raising an event with no subscribers does
        /// nothing.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
            }
        }

        protected virtual void OnIDChanged()
        {
            if (IDChanged != null)
            {
                IDChanged(this, new EventArgs());
            }
        }

        protected virtual void OnNameChanged()
        {
            if (NameChanged != null)
            {
                NameChanged(this, new EventArgs());
            }
        }

        protected virtual void OnBackendNameChanged()
        {
            if (BackendNameChanged != null)
            {
                BackendNameChanged(this, new EventArgs());
            }
        }

        protected virtual void OnIllustrationChanged()
        {
            if (IllustrationChanged != null)
            {
                IllustrationChanged(this, new EventArgs());
            }
        }

        #endregion

        #region Public Properties

        public int ID
        {
            get
            {
                return iID;
            }
            set
            {
                // The event fires only on an actual change. Setting the same value again is
                // silent.
                if (iID != value)
                {
                    iID = value;
                    OnIDChanged();
                    OnPropertyChanged("ID");
                }
            }
        }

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
                    OnNameChanged();
                    OnPropertyChanged("Name");
                }
            }
        }

        public string BackendName
        {
            get
            {
                return sBackendName;
            }
            set
            {
                if (sBackendName != value)
                {
                    sBackendName = value;
                    OnBackendNameChanged();
                    OnPropertyChanged("BackendName");
                }
            }
        }

        public Image Illustration
        {
            get
            {
                return oIllustration;
            }
            set
            {
                // This is a reference comparison. A different Image object holding the same
                // picture still counts as a change and raises both events.
                if (oIllustration != value)
                {
                    oIllustration = value;
                    OnIllustrationChanged();
                    OnPropertyChanged("Illustration");
                }
            }
        }

        public BindingList<ADrawingParametricParameter> Parameters
        {
            get
            {
                return oParameters;
            }
        }

        #endregion
    }

    public class DrawingParametric : ADrawingParametric
    {
        /// <summary>
        /// This loads its picture from a fixed local file, so it throws where that file does not
        /// exist.
        /// </summary>
        [Obsolete("Used for testing purposes only.")]
        public static DrawingParametric GenerateTestObject(int NewID, string NewName)
        {
            DrawingParametric oReturnObject = new DrawingParametric();
            oReturnObject.ID = NewID;
            oReturnObject.Name = NewName;
            oReturnObject.Illustration = Image.FromFile(@"C:\RectangleSashSet.JPG");

            oReturnObject.Parameters.Add(DrawingParametricParameter.GenerateTestObject(1, "Test Parameter 1"));
            oReturnObject.Parameters.Add(DrawingParametricParameter.GenerateTestObject(2, "Test Parameter 2"));
            oReturnObject.Parameters.Add(DrawingParametricParameter.GenerateTestObject(3, "Test Parameter 3"));

            return oReturnObject;
        }
    }
}

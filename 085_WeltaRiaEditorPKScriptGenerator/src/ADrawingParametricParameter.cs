using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Data;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// A parameter of a drawing parametric. Every setter raises an event only when the value
    /// actually changes.
    /// </summary>
    public abstract class ADrawingParametricParameter : INotifyPropertyChanged
    {
        /// <summary>
        /// Gets all the Drawing Parametric Parameters
        /// </summary>
        /// <param name="SourceConnectionString">String. Connection String to the database where the parameters are stored.</param>
        /// <returns>ADrawingParametricParameter()</returns>
        public static ADrawingParametricParameter[] GetAllFromDatabase(string SourceConnectionString)
        {
            List<ADrawingParametricParameter> oRetvals = new List<ADrawingParametricParameter>();

            SqlConnection oSQLConnection = new SqlConnection(SourceConnectionString);
            oSQLConnection.Open();

            // Every parameter is returned sorted by name, with no AssignedParametric set.
            SqlCommand oSQLCommand = new SqlCommand("SELECT * FROM DrawingParametricParameters ORDER BY Name", oSQLConnection);
            SqlDataReader oSQLDataReader = oSQLCommand.ExecuteReader();

            while (oSQLDataReader.Read())
            {
                DrawingParametricParameter oRetval = new DrawingParametricParameter();
                oRetval.ID = oSQLDataReader.GetInt32(oSQLDataReader.GetOrdinal("ID"));
                // GetString throws on a NULL Name or BackendName, so these columns must be
                // non-null.
                oRetval.Name = oSQLDataReader.GetString(oSQLDataReader.GetOrdinal("Name"));
                oRetval.BackendName = oSQLDataReader.GetString(oSQLDataReader.GetOrdinal("BackendName"));
                oRetval.ValueType = (ParametricParameterValueTypes)oSQLDataReader.GetInt32(oSQLDataReader.GetOrdinal("ValueType"));
                
                oRetvals.Add(oRetval);
            }

            oSQLConnection.Close();

            return oRetvals.ToArray();
        }

        /// <summary>
        /// Gets all the assigned Drawing Parametric Parameters of a DrawingParametric
        /// </summary>
        /// <param name="SourceConnectionString">String. Connection String to the database where the DrawingParametric is stored.</param>
        /// <param name="ParametricID">Int32. ID of the DrawingParametric you want to get the assigned parameters from.</param>
        /// <returns>ADrawingParametricParameter()</returns>
        public static ADrawingParametricParameter[] GetAllFromDatabase(string SourceConnectionString, int ParametricID)
        {
            List<ADrawingParametricParameter> oRetvals = new List<ADrawingParametricParameter>();

            SqlConnection oSQLConnection = new SqlConnection(SourceConnectionString);
            oSQLConnection.Open();

            SqlCommand oSQLCommand = new SqlCommand("SELECT DrawingParametricParameters.* FROM DrawingParametricParameters INNER JOIN DrawingParametricToDrawingParametricParameter ON (DrawingParametricParameters.ID = DrawingParametricToDrawingParametricParameter.DrawingParametricParameterID) WHERE DrawingParametricToDrawingParametricParameter.DrawingParametricID = " + ParametricID.ToString() + " ORDER BY Name", oSQLConnection);
            SqlDataReader oSQLDataReader = oSQLCommand.ExecuteReader();

            while (oSQLDataReader.Read())
            {
                DrawingParametricParameter oRetval = new DrawingParametricParameter();
                oRetval.ID = oSQLDataReader.GetInt32(oSQLDataReader.GetOrdinal("ID"));
                oRetval.Name = oSQLDataReader.GetString(oSQLDataReader.GetOrdinal("Name"));
                oRetval.BackendName = oSQLDataReader.GetString(oSQLDataReader.GetOrdinal("BackendName"));
                oRetval.ValueType = (ParametricParameterValueTypes)oSQLDataReader.GetInt32(oSQLDataReader.GetOrdinal("ValueType"));
                // The parametric is fetched again for every row, so each parameter gets its own
                // separately loaded parametric object.
                oRetval.AssignedParametric = ADrawingParametric.GetFromDatabase(SourceConnectionString, ParametricID);
                oRetvals.Add(oRetval);
            }

            oSQLConnection.Close();

            return oRetvals.ToArray();
        }

        /// <summary>
        /// Gets all the assigned Drawing Parametric Parameters of a DrawingParametric
        /// </summary>
        /// <param name="SourceConnectionString">String. Connection String to the database where the DrawingParametric is stored.</param>
        /// <param name="SourceParametric">DrawingParametric()</param>
        /// <returns>ADrawingParametricParameter()</returns>
        public static ADrawingParametricParameter[] GetAllFromDatabase(string SourceConnectionString, ADrawingParametric SourceParametric)
        {
            List<ADrawingParametricParameter> oRetvals = new List<ADrawingParametricParameter>();

            SqlConnection oSQLConnection = new SqlConnection(SourceConnectionString);
            oSQLConnection.Open();

            SqlCommand oSQLCommand = new SqlCommand("SELECT DrawingParametricParameters.* FROM DrawingParametricParameters INNER JOIN DrawingParametricToDrawingParametricParameter ON (DrawingParametricParameters.ID = DrawingParametricToDrawingParametricParameter.DrawingParametricParameterID) WHERE DrawingParametricToDrawingParametricParameter.DrawingParametricID = " + SourceParametric.ID.ToString() + " ORDER BY Name", oSQLConnection);
            SqlDataReader oSQLDataReader = oSQLCommand.ExecuteReader();

            DrawingParametricParameter oRetval;
            while (oSQLDataReader.Read())
            {
                oRetval = new DrawingParametricParameter();
                oRetval.ID = oSQLDataReader.GetInt32(oSQLDataReader.GetOrdinal("ID"));
                oRetval.Name = oSQLDataReader.GetString(oSQLDataReader.GetOrdinal("Name"));
                oRetval.BackendName = oSQLDataReader.GetString(oSQLDataReader.GetOrdinal("BackendName"));
                oRetval.ValueType = (ParametricParameterValueTypes)oSQLDataReader.GetInt32(oSQLDataReader.GetOrdinal("ValueType"));
                // Every returned parameter shares the caller's SourceParametric instance and no
                // reload is done.
                oRetval.AssignedParametric = SourceParametric;
                oRetvals.Add(oRetval);
            }

            oSQLConnection.Close();

            return oRetvals.ToArray();
        }

        /// <summary>
        /// Gets a single Drawing Parametric Parameter by its ID
        /// </summary>
        /// <param name="SourceConnectionString">String. Connection String to the database where the parameter is stored.</param>
        /// <param name="TargetID">Int32. ID of the parameter to load.</param>
        /// <param name="SourceParametric">The DrawingParametric the parameter is assigned to.</param>
        /// <returns>ADrawingParametricParameter</returns>
        public static ADrawingParametricParameter GetFromDatabase(string SourceConnectionString, int TargetID, ADrawingParametric SourceParametric)
        {
            // If no row matches TargetID, this returns a blank object with ID -1 and empty names
            // rather than null.
            DrawingParametricParameter oRetval = new DrawingParametricParameter();

            SqlConnection oSQLConnection = new SqlConnection(SourceConnectionString);
            oSQLConnection.Open();

            SqlCommand oSQLCommand = new SqlCommand("SELECT * FROM DrawingParametricParameters WHERE ID = " + TargetID.ToString(), oSQLConnection);
            // SingleRow reads at most one row, so the loop body runs at most once.
            SqlDataReader oSQLDataReader = oSQLCommand.ExecuteReader(CommandBehavior.SingleRow);

            while (oSQLDataReader.Read())
            {
                oRetval.ID = oSQLDataReader.GetInt32(oSQLDataReader.GetOrdinal("ID"));
                oRetval.Name = oSQLDataReader.GetString(oSQLDataReader.GetOrdinal("Name"));
                oRetval.BackendName = oSQLDataReader.GetString(oSQLDataReader.GetOrdinal("BackendName"));
                oRetval.ValueType = (ParametricParameterValueTypes)oSQLDataReader.GetInt32(oSQLDataReader.GetOrdinal("ValueType"));
                oRetval.AssignedParametric = SourceParametric;
            }

            oSQLConnection.Close();

            return oRetval;
        }

        public ADrawingParametricParameter()
        {
        }

        #region Public Events

        /// <summary>
        /// Occurs when a property value changes.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Occurs when a the ID value changes.
        /// </summary>
        public event EventHandler IDChanged;
        /// <summary>
        /// Occurs when a the Name value changes.
        /// </summary>
        public event EventHandler NameChanged;
        /// <summary>
        /// Occurs when a the BackendName value changes.
        /// </summary>
        public event EventHandler BackendNameChanged;
        /// <summary>
        /// Occurs when a the ValueType value changes.
        /// </summary>
        public event EventHandler ValueTypeChanged;
        /// <summary>
        /// Occurs when a the AssignedParametric value changes.
        /// </summary>
        public event EventHandler AssignedParametricChanged;
    
        #endregion
        
        #region Public Properties

        /// <summary>
        /// -1 marks an object that has not been loaded from the database.
        /// </summary>
        private int iID = -1;
        /// <summary>
        /// Gets or sets the ID for the object. Type: Int32 Default: -1.
        /// </summary>
        public int ID
        {
            get { return iID; }
            set
            {
                if (iID != value)
                {
                    iID = value;
                    this.OnIDChanged();
                    this.OnPropertyChanged("ID");
                }
            }
        }

        private string sName = "";
        /// <summary>
        /// Gets or sets the Name for the object. Type: string Default: "".
        /// </summary>
        public string Name
        {
            get { return sName; }
            set
            {
                if (sName != value)
                {
                    sName = value;
                    this.OnNameChanged();
                    this.OnPropertyChanged("Name");
                }
            }
        }

        private string sBackendName = "";
        /// <summary>
        /// Gets or sets the BackendName for the object. Type: string Default: "".
        /// </summary>
        public string BackendName 
        {
            get { return sBackendName; }
            set 
            {
                if (sBackendName != value)
                {
                    sBackendName = value;
                    this.OnBackendNameChanged();
                    this.OnPropertyChanged("BackendName");
                }
            }
        }

        private ADrawingParametric oAssingedParametric;
        /// <summary>
        /// This setter raises only AssignedParametricChanged and not PropertyChanged.
        /// </summary>
        public ADrawingParametric AssignedParametric
        {
            get { return oAssingedParametric; }
            set
            {
                if (oAssingedParametric != value)
                {
                    oAssingedParametric = value;
                    this.OnAssignedParametricChanged();
                }
            }
        }

        #endregion

        #region Value Type

        private ParametricParameterValueTypes oValueType;
        /// <summary>
        /// The ValueType of this DrawingParametricParameter
        /// </summary>
        public ParametricParameterValueTypes ValueType
        {
            get { return oValueType; }
            set
            {
                if (oValueType != value)
                {
                    oValueType = value;
                    this.OnValueTypeChanged();
                    this.OnPropertyChanged("ValueType");
                }
            }
        }

        #endregion
        
        #region Drawing Rule Methods

        /// <summary>
        /// Gets the Drawing Rules associated with this parameter
        /// </summary>
        /// <returns>DrawingRule()</returns>
        [Obsolete("This method is never used.")]
        public virtual ADrawingRule[] GetAssociatedDrawingRules()
        {
            return new ADrawingRule[] {};
        }


        #endregion

        #region Event/Methods

        /// <summary>
        /// Raised after the typed event in each setter. A null handler list means nobody is
        /// listening, so nothing is raised.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            if (this.PropertyChanged != null)
                this.PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
        }
        protected virtual void OnIDChanged()
        {
            if (this.IDChanged != null)
                this.IDChanged(this, new EventArgs());
        }
        protected virtual void OnNameChanged()
        {
            if (this.NameChanged != null)
                this.NameChanged(this, new EventArgs());
        }
        protected virtual void OnBackendNameChanged()
        {
            if (this.BackendNameChanged != null)
                this.BackendNameChanged(this, new EventArgs());
        }
        protected virtual void OnValueTypeChanged()
        {
            if (this.ValueTypeChanged != null)
                this.ValueTypeChanged(this, new EventArgs());
        }
        protected virtual void OnAssignedParametricChanged()
        {
            if (this.AssignedParametricChanged != null)
                this.AssignedParametricChanged(this, new EventArgs());
        }

        #endregion
    }
}

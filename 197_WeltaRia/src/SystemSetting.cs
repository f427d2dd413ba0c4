namespace WeltaRia
{
    using System;

    /// <summary>
    /// A "Table" of ParadigmPlus System settings (Bullet side etc).
    /// </summary>
    public class SystemSetting : MarshalByRefObject, ICloneable
    {
        private Guid id;    // record ID. Needed because this really is a table that needs to be managed by the UI
        private String name;    // the setting description
        private float fvalue;    // the value of the setting

        #region CTOR

        public SystemSetting()
            : base()
        {

        }
        #endregion

        #region MarshalByRefObject implementation
        /// <summary>
        /// Returning null gives this remoted object an infinite lease, so it is not collected while
        /// a remote client still holds a proxy.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Return the name of the setting for display in the UI.
        /// </summary>
        public override String ToString()
        {
            return (this.name);
        }
        #endregion

        #region Properties
        /// <summary>
        /// Get/Set the record id.
        /// </summary>
        public Guid ID
        {
            get { return this.id; }
            set { this.id = value; }
        }

        /// <summary>
        /// Get/Set the setting name (description).
        /// </summary>
        public String Name
        {
            get { return this.name; }
            set { this.name = value; }
        }

        /// <summary>
        /// Get/Set the value of the setting.
        /// </summary>
        public float Value
        {
            get { return this.fvalue; }
            set { this.fvalue = value; }
        }

      
        #endregion

        #region ICloneable Support
        /// <summary>
        /// Create a copy of the setting.
        /// </summary>
        public object Clone()
        {
            // A shallow field copy is enough here because every field is a value type or an
            // immutable string; the clone keeps the same ID.
            SystemSetting CloneObj = new SystemSetting();

            CloneObj.ID = this.id;
            CloneObj.Name = this.name;
            CloneObj.Value = this.Value;

            return (CloneObj);
        }
        #endregion

        #region VSA Scripting

        /// <summary>
        /// Obsolete.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript(string ObjectName, bool ObjectAlreadyDeclared, string CollectionName, bool AddToCollection, ref int Counter, Translator oTranslator)
        {
            return string.Empty;
        }
        #endregion
    }
}

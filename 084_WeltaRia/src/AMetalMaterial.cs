using System;
using System.Text;
using System.Globalization;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Data-Ish type class used for specifying properties of MetalMaterial (Groove Material)
    /// </summary>
    public abstract class AMetalMaterial : System.ComponentModel.INotifyPropertyChanged
    {
        #region "Required Constant Implementations"

        /// <summary>
        /// Constant Implementation of default ID to be used when a MetalMaterial cannot be found by ID
        /// </summary>
        public const int DEFAULT_ID = -1;

        /// <summary>
        /// Constant Implementation of root node element identifier to use when serializing
        /// </summary>
        public const string SERIALIZATION_ROOT_ID = "MetalMaterial";

        #endregion

        #region Required Property Value|Properties & Backing Stores

        /// <summary>
        /// Property of this Class: ID (Directly Serializable)
        /// </summary>
        private int iID = DEFAULT_ID;

        /// <summary>
        /// Property of this Class: Name (Directly Serializable)
        /// </summary>
        private String sName = String.Empty;

        /// <summary>
        /// Property of this Class: Description (Directly Serializable)
        /// </summary>
        private String sDescription = String.Empty;

        #endregion

        #region Property ChangeEvent Declarations

        /// <summary>
        /// INotifyPropertyChanged Implementation which fires when a property changes within the Metal Material to alert subscribers
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        #endregion

        #region Constructor Declarations

        /// <summary>
        /// Class Constructor which may initialize something "uber simple", add more to default constructor as required overloads.
        /// </summary>
        public AMetalMaterial()
        {
        }

        #endregion

        #region "Virtual (Overridable) Methods: Required for Dependency Injection, repopulation from Serialized Strings"

        /// <summary>
        /// Virtual (Overridable) Member which allows a serializer or service layer to retrieve an instance of the MetalMaterial Class being used with the current application
        /// </summary>
        /// <returns>A New instance of the class being used by the application</returns>
        protected abstract AMetalMaterial GetNewInstance();

        /// <summary>
        /// Virtual (Overridable) Method which allows the Serializer or Service Layer to get the Serialization Identifier for the MetalMaterial Class being used by the current aplication
        /// </summary>
        /// <returns>The String Identifier to tell a serialized string is associated with a class in an application.</returns>
        protected abstract string GetSerializationIdentifier();

        #endregion

        #region Property Declarations

        /// <summary>
        /// Property ID with getter from internal value.
        /// </summary>
        public int ID
        {
            get
            {
                return this.iID;
            }
            set
            {
                // Unlike AGroove, these setters raise no PropertyChanged, so changing a material's
                // fields in place does not refresh a groove's layer name; only assigning a
                // different MetalMaterial to the groove does.
                if (this.iID != value)
                {
                    this.iID = value;
                }

                return;
            }
        }

        /// <summary>
        /// Property Name with getter from internal value.
        /// </summary>
        public string Name
        {
            get
            {
                return this.sName;
            }
            set
            {
                if (this.sName != value)
                {
                    this.sName = value;
                }

                return;
            }
        }

        /// <summary>
        /// Property Description with getter from internal value.
        /// </summary>
        public string Description
        {
            get
            {
                return this.sDescription;
            }
            set
            {
                if (this.sDescription != value)
                {
                    this.sDescription = value;
                }

                return;
            }
        }

        #endregion

        #region Class Method Declarations

        // <summary>
        /// Method which produces the Layer Identifier String to be stored in the LayerName of the PrimeContainer, and in the future used in Cutlists
        /// </summary>
        /// <returns>A String to store in the PrimeContainer.LayerName and be parsed by Class Loader to reconstruct an object from</returns>
        public virtual string GetLayerIdentifierString()
        {
            // Example: ID 3 and Name "Steel" give "{3_ Steel}". Description is not part of the
            // identifier.
            return "{" + this.iID.ToString() + "_ " + this.Name + "}";
        }

        /// <summary>
        /// Method which loads a Groove Object from the Serialized format as specified by the Layer Identifier String, Specified Argument SourceIdentifierString
        /// </summary>
        /// <param name="SourceIdentifierString">Pre-parsed Layer Identifier String to Load from</param>
        /// <returns>True/False whether or not the string could be converted into an object</returns>
        public virtual bool LoadLayerIdentifierString(string SourceIdentifierString)
        {
            try
            {
                // Text between the first "{" and the last "}" is split on "_ ", or on ", " when "_
                // " is absent. Missing braces throw inside the try and the method returns false.
                string sInner = SourceIdentifierString.Substring(SourceIdentifierString.IndexOf("{") + 1, (SourceIdentifierString.LastIndexOf("}") - SourceIdentifierString.IndexOf("{")) - 1);

                string sDelimeter = "_ ";
                if (!sInner.Contains(sDelimeter))
                {
                    sDelimeter = ", ";
                }

                string[] substrs = sInner.Split(new string[] { sDelimeter }, StringSplitOptions.None);
                if (substrs != null)
                {
                    for (int i = 0; i < substrs.Length; i++)
                    {
                        // Field 0 is the ID and field 1 the Name; later fields are ignored. A
                        // non-numeric ID returns false with nothing changed.
                        switch (i)
                        {
                            case 0:
                                this.ID = Int32.Parse(substrs[i]);
                                break;
                            case 1:
                                this.Name = substrs[i];
                                break;
                        }
                    }
                }

                return true;
            }
            catch
            {
            }

            return false;
        }

        /// <summary>
        /// Method which acts as a surrogate serializer, to copy the properties of the current Groove object to the Specified Groove object Argument.
        /// </summary>
        /// <param name="oldObj">Another instance of AGroove class which will be copied to</param>
        public virtual void CopyFromExisting(AMetalMaterial SourceObject)
        {
            // SourceObject must not be null.
            this.ID = SourceObject.ID;
            this.Name = SourceObject.Name;
            this.Description = SourceObject.Description;
        }

        /// <summary>
        /// Method which returns a new instance of Groove class with all properties set to that of the current Groove object.
        /// </summary>
        /// <returns>A new instance of an AGroove with the properties set to a clip of the current Groove object</returns>
        public virtual AMetalMaterial Clone()
        {
            // Fields are copied through the setters into the instance returned by GetNewInstance.
            AMetalMaterial ClonedMaterial = this.GetNewInstance();
            ClonedMaterial.CopyFromExisting(this);
            return ClonedMaterial;
        }

        /// <summary>
        /// Virtual Method which returns a string representation of the serialized instance of the Grroove object where each property is an XML node, vs a simple subject = "value" type format
        /// </summary>
        /// <returns>An XML Node:Property serialized string representation of the instance</returns>
        public virtual String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement(SERIALIZATION_ROOT_ID);
            
            // The SID lets AMetalMaterialSerializationBootstrapper choose the concrete type on
            // load.
            writer.WriteAttributeString("SID", this.GetSerializationIdentifier());

            writer.WriteStartElement("ID");
            writer.WriteAttributeString("Value", this.ID.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("Name");
            writer.WriteAttributeString("Value", this.Name);
            writer.WriteEndElement();

            writer.WriteStartElement("Description");
            writer.WriteAttributeString("Value", this.Description);
            writer.WriteEndElement();

            writer.WriteEndElement();//SERIALIZATION_ROOT_ID
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// LoadXml throws on malformed text, and that exception is not caught here. The text must
        /// begin with the MetalMaterial element, because FirstChild would otherwise be an XML
        /// declaration or comment.
        /// </summary>
        public bool LoadSerialization(String RawSerialization)
        {
            XmlDocument x = new XmlDocument();
            x.LoadXml(RawSerialization);

            return LoadSerialization(x.FirstChild);
        }

        /// <summary>
        /// Missing elements keep their current values. Any exception returns false, but fields set
        /// before the failure keep their new values.
        /// </summary>
        public virtual bool LoadSerialization(XmlNode RootNode)
        {
            try
            {
                XmlNode xTemp = null;

                xTemp = RootNode.SelectSingleNode("ID");
                if (xTemp != null)
                {
                    this.ID = Int32.Parse(xTemp.Attributes["Value"].Value);
                }

                xTemp = RootNode.SelectSingleNode("Name");
                if (xTemp != null)
                {
                    this.Name = xTemp.Attributes["Value"].Value;
                }

                xTemp = RootNode.SelectSingleNode("Description");
                if (xTemp != null)
                {
                    this.Description = xTemp.Attributes["Value"].Value;
                }
            }
            catch 
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Method which fires the ChangeEvent Handler for this object when a property has changed
        /// </summary>
        /// <param name="PropertyName">Name of the Property which fired the event</param>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(PropertyName));
            }

            return;
        }

        #endregion
    }

    /// <summary>
    /// Chooses a concrete AMetalMaterial type from the SID attribute written by GetSerialization.
    /// </summary>
    public class AMetalMaterialSerializationBootstrapper
    {
        public AMetalMaterialSerializationBootstrapper()
        {
        }

        public AMetalMaterial GetFromSerialization(String RawSerialization)
        {
            XmlDocument x = new XmlDocument();
            x.LoadXml(RawSerialization);

            return GetFromSerialization(x.FirstChild);
        }

        public AMetalMaterial GetFromSerialization(System.Xml.XmlNode RootNode)
        {
            // A root without an SID attribute yields null.
            XmlAttribute Sid = RootNode.Attributes["SID"];
            if (Sid != null)
            {
                return GetFromSerialization(RootNode, Sid.Value);
            }

            return null;
        }

        /// <summary>
        /// Derived bootstrappers override this to map an SID to a concrete material; this version
        /// returns null, and AGroove.LoadSerialization stores that null as its material.
        /// </summary>
        public virtual AMetalMaterial GetFromSerialization(System.Xml.XmlNode RootNode, String SID)
        {
            return null; //For Now...
        }
    }
}

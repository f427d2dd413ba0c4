using System;
using System.Text;
using System.ComponentModel;

using System.Xml;
using System.Globalization;

using ZALDETIA.CommonLibrary;



namespace WeltaRia
{
    /// <summary>
    /// An option of a unit type, with its ID, name, sorting order and base layer names.
    /// </summary>
    public class SGUnitTypeOption : INotifyPropertyChanged
    {

        #region Ctors

        public SGUnitTypeOption()
        {

        }// ctor

        public SGUnitTypeOption(int NewID, string NewName, int NewOrder)
            : this()
        {
            ID = NewID;
            Name = NewName;
            Order = NewOrder;

        }// ctor

        /// <summary>
        /// Chains through the three-argument constructor, so ID, Name and Order are set first and
        /// the base names are set last.
        /// </summary>
        public SGUnitTypeOption(int NewID, string NewName, int NewOrder, string NewBaseLayerName, string NewBasePrimeContainerName)
            : this(NewID, NewName, NewOrder)
        {

            BaseLayerName = NewBaseLayerName;
            BasePrimeContainerName = NewBasePrimeContainerName;

        }// ctor

        #endregion

        #region Data Members

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Serialization Class Identifier
        /// </summary>
        public const string SID = "UnitTypeOption";
        public const int DEFAULT_ID = 0;
        public const int DEFAULT_ORDER = 0;
        
        private int iID = DEFAULT_ID;
        /// <summary>
        /// Gets or sets the Option ID related to the Business Object.
        /// </summary>
        /// <value>The ID of the Option.</value>
        public int ID
        {
            get { return iID; }

            set
            {
                // PropertyChanged is raised only when the value actually differs, so assigning the
                // same ID again notifies no one.
                if (iID != value)
                {
                    iID = value;
                    OnPropertyChanged("ID");
                }
            }
        }// prop

        private string sName = string.Empty;
        /// <summary>
        /// Gets or sets the Option Name related to the Business Object.
        /// </summary>
        /// <value>The Type of the Name.</value>
        public string Name
        {
            get { return sName; }

            set
            {
                if (sName != value)
                {
                    sName = value;
                    OnPropertyChanged("Name");
                }
            }
        }// prop

        private int iOrder = DEFAULT_ORDER;
        /// <summary>
        /// Gets or sets the Option Sorting Order related to the Business Object.
        /// </summary>
        /// <value>The Type of the Order.</value>
        public int Order
        {
            get { return iOrder; }

            set
            {
                if (iOrder != value)
                {
                    iOrder = value;
                    OnPropertyChanged("Order");
                }
            }
        }// prop

        private string sBaseLayerName = string.Empty;
        /// <summary>
        /// Gets or sets the Base Layer Name of the Drawing Sample Layer that should be duplicated to create this Layer.
        /// </summary>
        /// <value>The Name of the Base Drawing Layer.</value>
        public string BaseLayerName
        {
            get { return sBaseLayerName; }

            set
            {
                if (sBaseLayerName != value)
                {
                    sBaseLayerName = value;
                    OnPropertyChanged("BaseLayerName");
                }
            }
        }// prop

        private string sBasePrimeContainerName = string.Empty;
        /// <summary>
        /// Gets or sets the Name of the Base Prime Container that should be duplicated to create this Prime Container.
        /// </summary>
        /// <value>The Base Prime Container Name.</value>
        public string BasePrimeContainerName
        {
            get { return sBasePrimeContainerName; }

            set
            {
                if (sBasePrimeContainerName != value)
                {
                    sBasePrimeContainerName = value;
                    OnPropertyChanged("BasePrimeContainerName");
                }
            }
        }// prop

        #endregion

        #region Public Methods

        /// <summary>
        /// Gets a String Representation of the DrawingLayer that FabGalleryWrapper can understand.
        /// </summary>
        /// <returns></returns>
        public string GetLayerIdentifierString()
        {
            // Produces "{ID_ Name_ Order}"; for example ID 3, Name "Sash" and Order 1 give "{3_
            // Sash_ 1}". The base layer and prime container names are not part of this string. A
            // Name that itself contains "_ " splits into extra fields when loaded back.
            return "{" + ID.ToString() + "_ " + Name + "_ " + Order.ToString() + "}";
        }// void

        /// <summary>
        /// Loadss the LayerIdentifierString into the appropriate properties
        /// </summary>
        /// <param name="SourceIdentifierString"></param>
        /// <returns></returns>
        public bool LoadLayerIdentifierString(string SourceIdentifierString)
        {
            try
            {
                // Takes the text between the first "{" and the last "}". A null string or a
                // missing closing brace throws, and the method then returns false.
                string sTemp = SourceIdentifierString.Substring(SourceIdentifierString.IndexOf("{") + 1, SourceIdentifierString.LastIndexOf("}") - SourceIdentifierString.IndexOf("{") - 1);
                string sSplitString = "_ ";
                // Strings that separate their fields with ", " instead of "_ " are read the same
                // way.
                if (!sTemp.Contains(sSplitString))
                    sSplitString = ", ";

                // Fields are taken by position: 0 is ID, 1 is Name, 2 is Order. Extra fields are
                // ignored, and with fewer fields the remaining properties keep their current
                // values.
                string[] sValues = sTemp.Split(new string[] { sSplitString }, StringSplitOptions.None);
                if (sValues != null)
                {
                    for (int i = 0; i < sValues.Length; i++)
                    {
                        switch (i)
                        {
                            case 0:
                                // A non-numeric ID or Order throws and the method returns false,
                                // but properties assigned before the failure keep their new
                                // values.
                                ID = Int32.Parse(sValues[i]);
                                break;
                            case 1:
                                Name = sValues[i];
                                break;
                            case 2:
                                Order = Int32.Parse(sValues[i]);
                                break;
                        }
                    }
                }

                return true;
            }
            catch
            {
            }// try


            return false;
        }// bool
        
        #region ISerializable Members
        /// <summary>
        /// Gets the serialized data.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder sbSerialization = new StringBuilder();
            // Writes a root element carrying the SID, then one child element per property with the
            // text in its Value attribute.
            XmlWriter xwWriter = XmlWriter.Create(sbSerialization, XmlSettingHelper.GetSettings());
            
            // Start of our document
            xwWriter.WriteStartElement("SGUnitTypeOption");
            
            // Start our Serialize Class ID
            xwWriter.WriteAttributeString("SID", GetSerializationIdentifier());
            
            xwWriter.WriteStartElement("ID");
            // InvariantCulture keeps the written number independent of the current culture.
            xwWriter.WriteAttributeString("Value", ID.ToString(CultureInfo.InvariantCulture));
            xwWriter.WriteEndElement();
            
            xwWriter.WriteStartElement("Name");
            xwWriter.WriteAttributeString("Value", Name);
            xwWriter.WriteEndElement();
            
            xwWriter.WriteStartElement("Order");
            xwWriter.WriteAttributeString("Value", Order.ToString(CultureInfo.InvariantCulture));
            xwWriter.WriteEndElement();
            
            xwWriter.WriteStartElement("BaseLayerName");
            xwWriter.WriteAttributeString("Value", BaseLayerName);
            xwWriter.WriteEndElement();
            
            xwWriter.WriteStartElement("BasePrimeContainerName");
            xwWriter.WriteAttributeString("Value", BasePrimeContainerName);
            xwWriter.WriteEndElement();

            // End of the document (all sub-nodes should be closed.)
            xwWriter.WriteEndElement();

            xwWriter.Flush();
            // The builder holds the complete text only after the writer is flushed and closed.
            xwWriter.Close();
            return sbSerialization.ToString();
        }// string

        /// <summary>
        /// Loads the serialized data.
        /// </summary>
        /// <returns></returns>
        public string LoadSerialization(string SourceSerialization)
        {
            // Returns an empty string on success and the exception text on failure, never
            // throwing. Properties loaded before a failure keep their new values.
            try
            {
                // Get a Reader to begin reading our Serialization
                XmlDocument xdReader = new XmlDocument();
                xdReader.LoadXml(SourceSerialization);
                // The root element name and its SID attribute are not checked here.
                XmlElement rootNode = xdReader.DocumentElement;


                // Only direct children of the root are searched. A missing element resets the
                // property to its default rather than keeping the old value. An element without a
                // Value attribute throws, and the error text is returned.
                XmlNode toLoad = rootNode.SelectSingleNode("ID");
                if (toLoad != null)
                    ID = Int32.Parse(toLoad.Attributes["Value"].Value);
                else
                    ID = 0;


                toLoad = rootNode.SelectSingleNode("Name");
                if (toLoad != null)
                    Name = toLoad.Attributes["Value"].Value;
                else
                    Name = string.Empty;

                toLoad = rootNode.SelectSingleNode("Order");
                if (toLoad != null)
                    Order = Int32.Parse(toLoad.Attributes["Value"].Value);
                else
                    Order = 0;

                toLoad = rootNode.SelectSingleNode("BaseLayerName");
                if (toLoad != null)
                    BaseLayerName = toLoad.Attributes["Value"].Value;
                else
                    BaseLayerName = string.Empty;

                toLoad = rootNode.SelectSingleNode("BasePrimeContainerName");
                if (toLoad != null)
                    BasePrimeContainerName = toLoad.Attributes["Value"].Value;
                else
                    BasePrimeContainerName = string.Empty;


            }
            catch (Exception exError)
            {
                return (exError.ToString());
            }
            return "";
        }// string

        /// <summary>
        /// Gets Component Identifier for Serialization.
        /// </summary>
        /// <returns></returns>
        protected virtual string GetSerializationIdentifier()
        {
            // Derived classes override this to write their own SID into the root element.
            return SGUnitTypeOption.SID;
        }//string

        #endregion

        #endregion

        #region Protected Methods

        /// <summary>
        /// Raises the PropertyChanged Event (for implementation)
        /// </summary>
        /// <param name="PropertyName"></param>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            // With no subscribers the event field is null, so it is checked before raising.
            if (this.PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
        }// void

        #endregion


    }// end class
}// end namespace

using System;
using System.Collections;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
    /// <summary>
    /// Data-ish type class for specifying the properties of Groove (Panel, Flanking Glass) in Curtainwall
    /// </summary>
    public abstract class AGroove : System.ComponentModel.INotifyPropertyChanged
    {
        #region "Class Constants"

        /// <summary>
        /// Default values to use when A Groove cannot be found by ID within an application only supplied collection.
        /// </summary>
        public const int DEFAULT_ID = -1;

        /// <summary>
        /// The Root Node Element Identifier to use when serializing into XML
        /// </summary>
        public const string SERIALIZATION_ROOT_ID = "Groove";

        #endregion

        #region "Class Variable|Property Declarations"

        /// <summary>
        /// Stored Value|Property: Require Properties, ID for Groove to be loaded from
        /// </summary>
        private int iID = DEFAULT_ID;

        /// <summary>
        /// Stored Value|Property: Allowance for a user specified value to store within a Groove, usually the Course PartNumber
        /// </summary>
        private string sName = String.Empty;

        /// <summary>
        /// Stored Value|Property: Allowance for a user specified value to store within a Groove, usually the Course Description
        /// </summary>
        private string sDescription = String.Empty;

        /// <summary>
        /// Stored Value|Property: The MetalMaterial of the Groove to be used both for pricing and part number / description generation when CutList is available
        /// </summary>
        private AMetalMaterial oMetalMaterial;

        /// <summary>
        /// Stored Value|Property: The Prime Container which defines the Curve Geometry of the Groove
        /// </summary>
        private PrimeContainer oPC;

        /// <summary>
        /// Stored Value: The Prime Container's ID, to properly Serialize & Reconstitute a Prime, but not be dependent on Live Prime
        /// </summary>
        private Guid gPrimeContainerID;

        #endregion

        #region "Class Property ChangeEvent Declarations"

        /// <summary>
        /// INotifyPropertyChanged.PropertyChanged Event to Handler PropertyChanged Fires, when a property in the Groove is Changed
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// AGroove.PrimeContainerUpdated Event to Handler Groove PrimeContainerUpdated Fires, when a the value of PrimeContainerID is updated based on a change in PC
        /// </summary>
        public event EventHandler PrimeContainerUpdated;

        #endregion

        #region "Class Constructor Declaration"

        public AGroove()
        {
        }

        #endregion

        #region "Class Dependency Virtual (Overridable) Method Declarations"

        /// <summary>
        /// Virtual (Overridable) Method returns a new instance of a Groove class
        /// </summary>
        /// <returns>A new clean instance of a Groove class</returns>
        protected abstract AGroove GetNewInstance();

        /// <summary>
        /// Virtual (Overridable) Method returns the string used in the serialization to uniquely identify the Groove type
        /// </summary>
        /// <returns>Uniquely identifying string</returns>
        protected abstract string GetSerializationIdentifier();

        /// <summary>
        /// Virtual (Overridable) Method returns a serialization bootstrapper for MetalMaterial types critical to the Groove
        /// </summary>
        /// <returns>A new instance of a serialization bootstrapper to bootstrap a metal material</returns>
        protected abstract AMetalMaterialSerializationBootstrapper GetMetalMaterialSerializationBootstrapper();

        /// <summary>
        /// Virtual (Overridable) Method gets a new instance of the applications MetalMaterial type (for a certain product)
        /// </summary>
        /// <returns>New clean instance of the applications metal material type</returns>
        protected abstract AMetalMaterial GetMetalMaterialForIdentifierString();

        #endregion

        #region "Class Property Declarations"

        /// <summary>
        /// Instance property for AGrooveObject.ID, which gets/set iID.  Fires a change event whenever iID is changed, and updates the Layer Identifier String for the PrimeContainer.
        /// </summary>
        public int ID
        {
            get
            {
                return iID;
            }
            set
            {
                // Only a changed value raises PropertyChanged and rewrites the layer name;
                // assigning the current value does nothing. The same holds for Name, Description
                // and MetalMaterial.
                if (iID != value)
                {
                    iID = value;

                    // The event is raised before the layer name is rewritten, so PropertyChanged
                    // handlers still see the old layer name.
                    this.OnPropertyChanged("ID");

                    this.UpdatePrimeContainer();
                }

                return;
            }
        }

        /// <summary>
        /// Instance property for AGrooveObject.Name, which gets/set sName.  Fires a change event whenever sName is changed, and updates the Layer Identifier String for the PrimeContainer.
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

                    this.OnPropertyChanged("PartNumber");

                    this.UpdatePrimeContainer();
                }

                return;
            }
        }

        /// <summary>
        /// Instance property for AGrooveObject.Description, which gets/set sDescription.  Fires a change event whenever sDescription is changed, and updates the Layer Identifier String for the PrimeContainer.
        /// </summary>
        public string Description
        {
            get
            {
                return sDescription;
            }
            set
            {
                if (sDescription != value)
                {
                    sDescription = value;

                    this.OnPropertyChanged("Description");

                    this.UpdatePrimeContainer();
                }

                return;
            }
        }

        /// <summary>
        /// Instance property for AGrooveObject.MetalMaterial, which gets/set oMetalMaterial.  Fires a change event whenever oMetalMaterial is changed, and updates the Layer Identifier String for the PrimeContainer.
        /// </summary>
        public AMetalMaterial MetalMaterial
        {
            get
            {
                return this.oMetalMaterial;
            }
            set
            {
                if (this.oMetalMaterial != value)
                {
                    this.oMetalMaterial = value;

                    OnPropertyChanged("MetalMaterial");

                    this.UpdatePrimeContainer();
                }

                return;
            }
        }

        /// <summary>
        /// Instance property for AGrooveObject.PC (Prime Container), which gets/set oPC.  Fires a change event whenever oPC is changed.
        /// </summary>
        public PrimeContainer PC
        {
            get
            {
                return this.oPC;
            }
            set
            {
                // Containers are compared by reference; assigning the same container again does
                // not refresh the layer name.
                if (this.oPC != value)
                {
                    this.oPC = value;

                    this.OnPropertyChanged("PC");

                    // A null PC skips the refresh, leaving PrimeContainerID at the last
                    // container's ID so GetPrimeContainerID can still report it.
                    this.UpdatePrimeContainer();
                }
                return;
            }
        }

        /// <summary>
        /// Protected property for AGrooveObject.PrimeContainerID, which gets/set gPrimeContainerID.  This is for peristing the ID after PC is dropped, to make sure the Serialization will always (regardless of sequence reload right) set the PC back to the right ID.
        /// </summary>
        protected Guid PrimeContainerID
        {
            get
            {
                return this.gPrimeContainerID;
            }
            set
            {
                if (this.gPrimeContainerID != value)
                {
                    this.gPrimeContainerID = value;

                    this.OnPropertyChanged("PrimeContainerID");
                }

                return;
            }
        }

        #endregion

        #region "Class Method Declarations"

        /// <summary>
        /// Method to obtain the PrimeContainer ID.  If the PC for the Courses object is not null return the ID of the PC.  Else use the PrimeContainerID
        /// </summary>
        /// <returns>The ID of the PrimeContainer that represents the Groove Object</returns>
        public Guid GetPrimeContainerID()
        {
            if (this.PC != null)
            {
                return this.PC.ID;
            }

            return this.PrimeContainerID;
        }

        /// <summary>
        /// Method to Calculate the Total Length of a PrimeContainer used to Draw/Layout the graphical representation of the Groove
        /// </summary>
        /// <returns>The Length of the Prime representing the Groove Curve</returns>
        public double GetTotalGrooveLength()
        {
            // Returns 0 when PC is null. Items are matched by exact runtime type name, so only
            // DrawLine and DrawArc contribute; other item types, including subclasses of those
            // two, are skipped.
            double dLength = 0.0;
            if (this.PC != null)
            {
                //NOTE: Assumption that their will only be one LayerContainer, and one LayerContainer argument nothing about it..
                foreach (LayerContainer lc in this.PC.oLayers)
                {
                    foreach (ADrawItems primeItem in lc.oPrimes)
                    {
                        switch (primeItem.GetType().Name)
                        {
                            case "DrawLine":
                                dLength += ((DrawLine)primeItem).Length;
                                break;
                            case "DrawArc":
                                dLength += ((DrawArc)primeItem).Length;
                                break;
                        }
                    }
                }
            }

            return dLength;
        }

        #region Identifier String Methods

        /// <summary>
        /// Method to handle updating the PrimeContainer's LayerName for Layer Identifier String.  Updates only the Last Layer of LayerName, which is DELIMITED by either: _ -_ (for old style PCs), or -_ (for newer style PCs).  Also raises a PrimeContainerUpdated Event for any Groove's in Parent Context which need to be updated.
        /// </summary>
        protected virtual void UpdatePrimeContainer()
        {
            // Does nothing, and raises no PrimeContainerUpdated, when PC is null or has no layers.
            // Only the first layer's name is rewritten.
            if (this.PC != null && this.PC.oLayers.Count > 0)
            {
                // Records the container ID so it survives after PC is cleared.
                this.PrimeContainerID = this.PC.ID;

                LayerContainer layer = (LayerContainer)this.PC.oLayers[0];
                if (layer != null)
                {
                    // " - " takes precedence; " : " is tried only when " - " is absent from the
                    // name.
                    string sDelimeter = " - ";
                    if (!layer.sLayerName.Contains(sDelimeter))
                    {
                        sDelimeter = " : ";
                    }
                    string[] arrParts = layer.sLayerName.Split(new string[] { sDelimeter }, StringSplitOptions.None);
                    if (arrParts != null && arrParts.Length > 1)
                    {
                        // Example: "A - B - {1_ X}" becomes "A - B - {2_ Y}" after ID and Name
                        // change to 2 and Y. Parts split on " : " are rejoined with " - ", so "A :
                        // old" becomes "A - " followed by the identifier.
                        arrParts[arrParts.Length - 1] = this.GetLayerIdentifierString();
                        layer.sLayerName = String.Join(" - ", arrParts);
                    }
                    else
                    {
                        // A name with neither delimiter is replaced outright, so its earlier text
                        // is not kept.
                        layer.sLayerName = "(GRV) - " + this.GetLayerIdentifierString();
                    }

                    this.OnPrimeContainerUpdated();
                }
            }

            return;
        }

        /// <summary>
        /// Method which acts as a surrogate serializer, to copy the properties of the current Groove object to the Specified Groove object Argument.
        /// </summary>
        /// <param name="SourceObject">Another instance of AGroove class which will be copied to</param>
        public virtual void CopyFromExisting(AGroove SourceObject)
        {
            // Each assignment goes through the property setter, so copying raises PropertyChanged
            // and may rewrite this groove's layer name for each changed field. PC and
            // PrimeContainerID are not copied. SourceObject must not be null.
            this.ID = SourceObject.ID;
            this.Name = SourceObject.Name;
            this.Description = SourceObject.Description;

            if (SourceObject.MetalMaterial != null)
            {
                // A clone is stored rather than the source's reference, so the two grooves do not
                // share one material instance.
                this.MetalMaterial = SourceObject.MetalMaterial.Clone();
            }
            else
            {
                this.MetalMaterial = null;
            }

            return;
        }

        /// <summary>
        /// Method which returns a new instance of Groove class with all properties set to that of the current Groove object.
        /// </summary>
        /// <returns>A new instance of an AGroove with the properties set to a clip of the current Groove object</returns>
        public virtual AGroove Clone()
        {
            // The clone has no PC, so its layer-name refresh does nothing until a container is
            // assigned.
            AGroove ClonedGroove = this.GetNewInstance();
            ClonedGroove.CopyFromExisting(this);
            return ClonedGroove;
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

            if (this.MetalMaterial != null)
            {
                writer.WriteStartElement("MetalMaterial");
                // The material's own XML, with its MetalMaterial root and SID, is nested raw
                // inside this MetalMaterial element; LoadSerialization therefore reads the
                // element's first child.
                writer.WriteRaw(this.MetalMaterial.GetSerialization());
                writer.WriteEndElement();
            }

            // The container ID is written while a live PC is attached, or from the stored
            // PrimeContainerID when PC has been cleared but an ID was recorded.
            if (this.PC != null || this.PrimeContainerID != Guid.Empty)
            {
                writer.WriteStartElement("PrimeContainerID");
                writer.WriteAttributeString("Value", this.GetPrimeContainerID().ToString());
                writer.WriteEndElement();
            }

            writer.WriteEndElement();//SERIALIZATION_ROOT_ID
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// LoadXml throws on malformed text, and that exception is not caught here. FirstChild is
        /// the first node of the document, so the text must begin with the Groove element rather
        /// than an XML declaration or comment.
        /// </summary>
        public bool LoadSerialization(String RawSerialization)
        {
            XmlDocument x = new XmlDocument();
            x.LoadXml(RawSerialization);

            return LoadSerialization(x.FirstChild);
        }

        /// <summary>
        /// Missing elements leave the current values as they are. Any exception, such as a missing
        /// Value attribute, a non-numeric ID or a malformed Guid, returns false, but fields set
        /// before the failure keep their new values. Setters run, so events fire and the layer name
        /// may be rewritten during loading.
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

                xTemp = RootNode.SelectSingleNode("MetalMaterial");
                if (xTemp != null)
                {
                    AMetalMaterialSerializationBootstrapper MetalMatBoot = this.GetMetalMaterialSerializationBootstrapper();
                    this.MetalMaterial = MetalMatBoot.GetFromSerialization(xTemp.FirstChild);
                }

                xTemp = RootNode.SelectSingleNode("PrimeContainerID");
                if (xTemp != null)
                {
                    // Only the stored ID is restored; PC itself is left unchanged.
                    this.PrimeContainerID = new Guid(xTemp.Attributes["Value"].Value);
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
        }

        /// <summary>
        /// Method which Fires the PrimeContainerUpdated event, fires anytime the Layer Identifier string is updated for the PrimeContainer.
        /// </summary>
        protected virtual void OnPrimeContainerUpdated()
        {
            if (PrimeContainerUpdated != null)
            {
                PrimeContainerUpdated(this, new EventArgs());
            }
        }

        /// <summary>
        /// Method which produces the Layer Identifier String to be stored in the LayerName of the PrimeContainer, and in the future used in Cutlists
        /// </summary>
        /// <returns>A String to store in the PrimeContainer.LayerName and be parsed by Class Loader to reconstruct an object from</returns>
        public virtual string GetLayerIdentifierString()
        {
            // Example: ID 12, Name "AL" and a material with ID 3 and Name "Steel" give "{12_ AL_
            // {3_ Steel}}". Without a material the result is "{12_ AL}".
            string identityString = "{" + this.ID.ToString() + "_ " + this.Name;
            if (this.MetalMaterial != null)
            {
                identityString = identityString + "_ " + this.MetalMaterial.GetLayerIdentifierString();
            }
            identityString = identityString + "}";

            return identityString;
        }

        /// <summary>
        /// Method which loads a Groove Object from the Serialized format as specified by the Layer Identifier String, Specified Argument SourceIdentifierString
        /// </summary>
        /// <param name="SourceIdentifierString">Pre-parsed Layer Identifier String to Load from</param>
        /// <returns>Whether or not the string could be converted into an object</returns>
        public virtual bool LoadLayerIdentifierString(string SourceIdentifierString)
        {
            try
            {
                // Takes the text between the first "{" and the last "}", so the nested material
                // braces stay inside. A string without braces throws here and the method returns
                // false.
                string sInner = SourceIdentifierString.Substring(SourceIdentifierString.IndexOf("{") + 1, (SourceIdentifierString.LastIndexOf("}") - SourceIdentifierString.IndexOf("{")) - 1);

                // Text using ", " as separator is accepted when "_ " does not appear anywhere in
                // the inner text.
                string sDelimeter = "_ ";
                if (!sInner.Contains(sDelimeter))
                {
                    sDelimeter = ", ";
                }

                // Delimiters inside nested braces are masked as "||" so the split below keeps the
                // whole material token as one field. Example: "12_ AL_ {3_ Steel}" is masked to
                // "12_ AL_ {3|| Steel}", split into "12", "AL" and "{3|| Steel}", and the last is
                // restored to "{3_ Steel}".
                int iOpeningBracket = sInner.IndexOf("{");
                while (iOpeningBracket >= 0)
                {
                    String VeryInner = sInner.Substring(iOpeningBracket+1, (sInner.IndexOf("}") - iOpeningBracket) - 1);
                    sInner = sInner.Replace(VeryInner, VeryInner.Replace(sDelimeter, "||"));

                    iOpeningBracket = sInner.IndexOf("{", iOpeningBracket + 1);
                }

                string[] substrs = sInner.Split(new string[] { sDelimeter }, StringSplitOptions.None);
                for (int i = 0; i < substrs.Length; i++)
                {
                    substrs[i] = substrs[i].Replace("||", sDelimeter);
                }

                if (substrs != null)
                {
                    for (int i = 0; i < substrs.Length; i++)
                    {
                        // Fields map by position: ID, Name, then material. Extra fields are
                        // ignored, and a shorter list leaves the remaining properties untouched.
                        switch (i)
                        {
                            case 0:
                                // A non-numeric ID throws before anything is assigned, so the
                                // method returns false with this groove unchanged.
                                this.ID = Int32.Parse(substrs[i]);
                                break;
                            case 1:
                                this.Name = substrs[i];
                                break;
                            case 2:
                                // A fresh material instance replaces any existing one before
                                // parsing, even if that parse then fails.
                                this.MetalMaterial = this.GetMetalMaterialForIdentifierString();
                                this.MetalMaterial.LoadLayerIdentifierString(substrs[i]);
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

        #endregion

        #endregion

    }

    /// <summary>
    /// Chooses a concrete AGroove type from the SID attribute written by GetSerialization.
    /// </summary>
    public class AGrooveSerializationBootstrapper
    {
        private ArrayList oPrimeContainers;

        public AGrooveSerializationBootstrapper()
        {
        }

        public ArrayList PrimeContainers
        {
            get
            {
                return this.oPrimeContainers;
            }
            set
            {
                if (this.oPrimeContainers != value)
                {
                    this.oPrimeContainers = value;
                }
            }
        }

        public AGroove GetFromSerialization(String RawSerialization)
        {
            XmlDocument x = new XmlDocument();
            x.LoadXml(RawSerialization);

            return GetFromSerialization(x.FirstChild);
        }

        public AGroove GetFromSerialization(System.Xml.XmlNode RootNode)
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
        /// Derived bootstrappers override this to map an SID to a concrete groove; this version
        /// returns null, and the string and node overloads pass on whatever it returns.
        /// </summary>
        public virtual AGroove GetFromSerialization(System.Xml.XmlNode RootNode, String SID)
        {
            return null; //For Now...
        }
    }
}

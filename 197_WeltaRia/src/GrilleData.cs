using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// This class represents the grille data within an item.
    /// </summary>
    public class GrilleData 
    {
        private string m_sName;
        private float m_fFloatValue = 0;
        private string m_sStringValue = "";
        private bool m_bIncludeInAttributeDisplay = false;
        private bool m_bCheckConsistency = false;
        private bool m_bInconCheckLocked = false;

        /// <summary>
        /// This constructor just initializes the name and the float to empty.
        /// </summary>
        public GrilleData()
        {
            this.m_sName = "";
            this.m_fFloatValue = 0;
            this.m_sStringValue = "";
            this.Visible = true;
            this.m_bCheckConsistency = false;
            this.m_bInconCheckLocked = false;
            this.AnsweredBy = AnsweredBy.UnAnswered;
        }

        /// <summary>
        /// Get and set the name.
        /// </summary>
        /// <value>The name.</value>
        public string Name
        {
            get { return this.m_sName; } 
            set { this.m_sName = value; }
        }

        /// <summary>
        /// Gets or sets the name of the question.
        /// </summary>
        /// <value>The name of the question.</value>
        public string QuestionDisplayName { get; set; }

        /// <summary>
        /// Gets or sets the display name of the current answer.
        /// </summary>
        /// <value>The display name of the current answer.</value>
        public string CurrentAnswerDisplayName { get; set; }

        /// <summary>
        /// Get and set the float.
        /// </summary>
        /// <value>The float value.</value>
        public float FloatValue
        {
            get { return this.m_fFloatValue; }
            set { this.m_fFloatValue = value; }
        }

        /// <summary>
        /// Get and set the std value.
        /// </summary>
        /// <value>The string value.</value>
        public string StringValue
        {
            get { return this.m_sStringValue; }
            set { this.m_sStringValue = value; }
        }

        /// <summary>
        /// Used to set/get the flag that indicates that when displaying attributes, 
        /// this grille data should be displayed
        /// </summary>
        /// <value>if this grille should be included in attribute display</value>
        public bool IncludeInAttributeDisplay
        {
            get { return this.m_bIncludeInAttributeDisplay; }
            set { this.m_bIncludeInAttributeDisplay = value; }
        }

        /// <summary>
        /// Used to set/get the answer visibility setting
        /// </summary>
        /// <value>if the answer is visible</value>
        public bool Visible { get; set; }

        /// <summary>
        /// Used to set/get the matching level that stock unit is to use with
        /// this grille data for the boneyard methodology
        /// </summary>
        /// <value>The boneyard matching level.</value>
        [Obsolete("The boneyard feature has been removed. This property is no longer populated and should not be used.", true)]
        public int BoneyardMatchingLevel { get; set; }

        /// <summary>
        /// Used to indicate if Question Answer visibility flag
        /// has to included in Serialization.
        /// This is used by some client application to set the question answer
        /// visibility on an item.
        /// </summary>
        /// <value>if answer visibility flag should be included in serialization</value>
        public bool IncludeQAVisibilityFlag { get; set; }

        /// <summary>
        /// Gets or sets a value indicating if the item should use the ADP Stock Unit Matching or not.
        /// </summary>
        /// <value>If Matching should be resolved for ADP or not</value>
        public bool ResolveADPStockUnitMatching { get; set; }

        /// <summary>
        /// Gets or sets if the grille should check for inconsistency.
        /// </summary>
        /// <value>if the grille should check for inconsistency</value>
        public bool CheckConsistency
        {
            get { return this.m_bCheckConsistency; }
            set { this.m_bCheckConsistency = value; }
        }

        /// <summary>
        /// Gets or sets the inconsistency check lock.
        /// </summary>
        /// <value>if the grille should lock the inconsistency checking for this grille</value>
        public bool InconsistencyCheckLocked
        {
            get { return this.m_bInconCheckLocked; }
            set { this.m_bInconCheckLocked = value; }
        }
        
        /// <summary>
        /// Gets or sets the answered by.
        /// </summary>
        /// <value>The answered by.</value>
        public AnsweredBy AnsweredBy { get; set; }

        /// <summary>
        /// Returns a <see cref="T:System.String"/> that represents the current <see cref="T:System.Object"/>.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.String"/> that represents the current <see cref="T:System.Object"/>.
        /// </returns>
        public override string ToString()
        {
            return this.m_sName;
        }

        /// <summary>
        /// Provides access to serialization.
        /// </summary>
        /// <param name="forHashCode">true if the object will be serialized just for Hash Code computing</param>
        /// <returns>serialized XML string</returns>
        public string GetSerialization(bool forHashCode)
        {
            PKSerializationParams serParams = new PKSerializationParams();
            serParams.ForHashCode = forHashCode;
            serParams.ResolveADPStockUnitMatching = this.ResolveADPStockUnitMatching;

            return this.GetSerialization(serParams);
        }
   
        /// <summary>
        /// Provides access to serialization.
        /// </summary>
        /// <param name="serParams">Serialization Parameters</param>
        /// <param name="myXmlTextWriter">XML Writer</param>
        public void GetSerialization(PKSerializationParams serParams, XmlWriter myXmlTextWriter)
        {
            // The flag's sense is inverted: every serialization other than stock unit hashing
            // counts here. Display, consistency, visibility and display-name data are written only
            // then, so they never change a stock unit hash.
            bool forDatabaseStockUnitHashing = !serParams.ForStockUnitHashing;

            myXmlTextWriter.WriteStartElement("g");
            myXmlTextWriter.WriteStartElement("n", null);
            myXmlTextWriter.WriteString(this.Name);
            myXmlTextWriter.WriteEndElement();
            // Only values above zero are written. A missing f element leaves FloatValue at its
            // default of 0 on load.
            if (this.FloatValue > 0)
            { 
                myXmlTextWriter.WriteStartElement("f", null);  
                // The text format comes from serParams. LoadSerialization parses it with the
                // invariant culture unless the node carries a CultureInfo attribute, so the two
                // must agree.
                myXmlTextWriter.WriteString(serParams.FloatToString(this.FloatValue));
                myXmlTextWriter.WriteEndElement();
            }

            // Null, empty and whitespace-only strings are omitted, and on load StringValue keeps
            // its default of "".
            if (!string.IsNullOrWhiteSpace(this.StringValue))
            {
                myXmlTextWriter.WriteStartElement("s", null);
                myXmlTextWriter.WriteString(this.StringValue);
                myXmlTextWriter.WriteEndElement();
            }

            // CC and CCL are written only together with i. When IncludeInAttributeDisplay is
            // false, the consistency flags are not saved at all.
            if (this.IncludeInAttributeDisplay && forDatabaseStockUnitHashing)
            {
                myXmlTextWriter.WriteStartElement("i", null);
                // Boolean.ToString writes "True" or "False", which bool.Parse reads back.
                myXmlTextWriter.WriteString(this.IncludeInAttributeDisplay.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("CC", null);
                myXmlTextWriter.WriteString(this.CheckConsistency.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("CCL", null);
                myXmlTextWriter.WriteString(this.InconsistencyCheckLocked.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            
            // V is written only when the client asked for it. Without it, Visible keeps its
            // constructor default of true on load.
            if (forDatabaseStockUnitHashing && this.IncludeQAVisibilityFlag)
            {
                myXmlTextWriter.WriteStartElement("V", null);
                myXmlTextWriter.WriteString(this.Visible.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            
            // UnAnswered is the constructor default, so leaving it out still round-trips.
            if (this.AnsweredBy != AnsweredBy.UnAnswered)
            {
                myXmlTextWriter.WriteStartElement("a", null);
                // The enum is stored as its integer value, so renumbering AnsweredBy members
                // changes the meaning of saved data.
                myXmlTextWriter.WriteString(Convert.ToString((int)this.AnsweredBy));
                myXmlTextWriter.WriteEndElement();
            }

            if (forDatabaseStockUnitHashing && !string.IsNullOrEmpty(this.QuestionDisplayName))
            {
                myXmlTextWriter.WriteElementString("qd", this.QuestionDisplayName);
            }

            if (forDatabaseStockUnitHashing && !string.IsNullOrEmpty(this.CurrentAnswerDisplayName))
            {
                myXmlTextWriter.WriteElementString("ad", this.CurrentAnswerDisplayName);
            }
            
            // The loader matches elements by name, not position. Changing the write order still
            // changes the produced string and any hash computed from it.
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Provides access to serialization.
        /// </summary>
        /// <param name="SerParams">The s params.</param>
        /// <returns>serialized XML string</returns>
        /// <exception cref="System.ObjectDisposedException">Thrown when the array is disposed.</exception>
        public string GetSerialization(PKSerializationParams SerParams)
        {
            // The output is a single g element, written with the shared settings from
            // XmlSettingHelper.
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings oWriterSettings = XmlSettingHelper.GetSettings();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(sb, oWriterSettings))
            {
                this.GetSerialization(SerParams, myXmlTextWriter);
                // Flushing first puts all buffered output into the StringBuilder. Returning inside
                // the using block still disposes the writer.
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return sb.ToString();
            } 
        }

        /// <summary>
        /// Method for restoring the item with the parameter serialized in the XML.
        /// </summary>
        /// <param name="node">node of the serlialized xml to load</param>
        public void LoadSerialization(XmlNode node)
        {
            // The invariant culture is used for parsing f unless the node names a culture in a
            // CultureInfo attribute.
            IFormatProvider provider = CultureInfo.InvariantCulture;
            if ((node.Attributes != null) && (node.Attributes.Count > 0))
            {
                // "CultureInfo" attribute may not exist for legacy serialization programs
                XmlNode cultureInfoAttribute = node.Attributes.GetNamedItem("CultureInfo");
                if (cultureInfoAttribute != null)
                {
                    // An unknown culture name throws CultureNotFoundException here.
                    provider = new CultureInfo(cultureInfoAttribute.Value, true);
                }
            }

            // Only properties whose element is present are assigned. Loading into an already used
            // object keeps its other values.
            foreach (XmlNode childnode in node.ChildNodes)
            {
                // Text, comment and other non-element nodes are skipped.
                if (childnode.NodeType == XmlNodeType.Element)
                {
                    // We grab this data a single time, since otherwise the XmlNode API
                    // provides horrible performance.
                    string innerText = childnode.InnerText;
                    // Unknown element names are ignored, and a repeated element overwrites the
                    // earlier value.
                    switch (childnode.Name)
                    {
                        case "n":
                            this.Name = innerText;
                            break;
                            
                        case "f":
                            // Text that does not parse in the chosen culture throws
                            // FormatException.
                            this.FloatValue = float.Parse(innerText, provider);
                            break;
                            
                        case "s":
                            this.StringValue = innerText;
                            break;
                            
                        case "i":
                            // Anything other than "True" or "False" (case-insensitive) throws
                            // FormatException.
                            this.IncludeInAttributeDisplay = bool.Parse(innerText);
                            break;
   
                        case "CC":         
                            this.CheckConsistency = bool.Parse(innerText);
                            break;
                            
                        case "CCL":
                            this.InconsistencyCheckLocked = bool.Parse(innerText);
                            break;
                            
                        case "V":
                            this.Visible = bool.Parse(innerText);
                            break;
                            
                        case "a":
                            // Any integer is accepted and cast, including numbers with no matching
                            // AnsweredBy member.
                            this.AnsweredBy = (AnsweredBy)Convert.ToInt32(innerText);
                            break;

                        case "qd":
                            this.QuestionDisplayName = innerText;
                            break;
                            
                        case "ad":
                            this.CurrentAnswerDisplayName = innerText;
                            break;
                    }
                }
            }
        }
    }
}

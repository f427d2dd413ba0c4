using System;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// This defines the Data class for EDIConfiguratorControl objects.
    /// </summary>
    public class EDIConfiguratorData
    {
        #region private properties
        private const int SerializationVersion = 1;
        /// <summary>
        /// stained glass part number as it would be stored in QLines and Templates
        /// </summary>
        private string sStainedGlassPart;
        /// <summary>
        /// private property to hold the EDIQuestionData list of questions
        /// </summary>
        private EDIQuestionDataList alQuestions;
        /// <summary>
        /// private property to hold the EDIQuestionData list of Dimensions
        /// </summary>
        private EDIQuestionDataList alDimensions;
        /// <summary>
        /// private property to hold the WSID associated with this
        /// </summary>
        private int iWSID;
        /// <summary>
        /// private property to hold the Number Wide
        /// </summary>
        private int iNumberWide;
        /// <summary>
        /// private property to hold the Grille pattern
        /// </summary>
        private string sGrillePattern;
        /// <summary>
        /// private property to hold the Line Qty
        /// </summary>
        private float iLineQty;
        /// <summary>
        /// private property to hold the Window Facing
        /// </summary>
        private WindowFacing facing;
        /// <summary>
        /// ArrayList of Stacked Units
        /// </summary>
        private EDIConfiguratorDataList alStackedUnits;
        /// <summary>
        /// flag to indicate if a match for this object will throw an exception in the configurator if not found
        /// </summary>
        private bool bErrorIfNoMatchingData;
        #endregion
        #region Public Methods

        /// <summary>
        /// Default Constructor
        /// </summary>
        public EDIConfiguratorData()
        {
            // The three lists start empty rather than null, so the serializers and CloneMe can
            // walk them without null checks.
            this.alQuestions = new EDIQuestionDataList();
            this.alDimensions = new EDIQuestionDataList();
            this.alStackedUnits = new EDIConfiguratorDataList();
            this.iWSID = 0;
            // A new configuration counts as one unit wide and one line unit until told otherwise.
            this.iNumberWide = 1;
            this.sGrillePattern = "";
            this.iLineQty = 1;
            this.facing = WindowFacing.NotSupported;
            this.bErrorIfNoMatchingData = false;
            this.sStainedGlassPart = String.Empty;
            this.TotalListPrice = 0;
            PKTestName = String.Empty;
        }

        /// <summary>
        /// Deep copy: the three lists are cloned item by item, so editing the copy's questions,
        /// dimensions or stacked units leaves this object untouched.
        /// </summary>
        public EDIConfiguratorData CloneMe()
        {
            EDIConfiguratorData obj = new EDIConfiguratorData();
            obj.alDimensions = this.alDimensions.CloneMe();
            obj.alQuestions = this.alQuestions.CloneMe();
            obj.alStackedUnits = this.alStackedUnits.CloneMe();
            obj.facing = this.facing;
            obj.iLineQty = this.iLineQty;
            obj.iNumberWide = this.iNumberWide;
            obj.iWSID = this.iWSID;
            obj.sGrillePattern = this.sGrillePattern;
            obj.bErrorIfNoMatchingData = this.bErrorIfNoMatchingData;
            obj.StainedGlassPart = StainedGlassPart;
            obj.TotalListPrice = TotalListPrice;
            obj.PKTestName = this.PKTestName;
            // WSGrowSize and PKTestName are copied here as well, so a clone serializes the same as
            // its source.
            obj.WSGrowSize = this.WSGrowSize;
            return obj;
        }

        #endregion

        #region public properties

        /// <summary>
        /// stained glass part number as it would be stored in QLines and Templates
        /// </summary>
        public string StainedGlassPart
        {
            get { return sStainedGlassPart; }
            set { sStainedGlassPart = value; }
        }
        
        /// <summary>
        /// Public accessor for the EDIQuestionData property
        /// </summary>
        public EDIQuestionDataList Questions
        {
            get { return alQuestions;}
            set { alQuestions = value;}
        }

        /// <summary>
        /// Public accessor for the alDimensions property
        /// </summary>
        public EDIQuestionDataList Dimensions
        {
            get { return alDimensions; }
            set { alDimensions = value; }
        }

        /// <summary>
        /// Public acccessor for the WSID
        /// </summary>
        public int WSID
        {
            get { return iWSID; }
            set { iWSID = value; }
        }

        /// <summary>
        /// Public accessor for the Number Wide
        /// </summary>
        public int NumberWide
        {
            get { return iNumberWide; }
            set { iNumberWide = value; }
        }

        /// <summary>
        /// Public accessor for the Grille Pattern
        /// </summary>
        public string GrillePattern
        {
            get { return sGrillePattern; }
            set { sGrillePattern = value; }
        }

        /// <summary>
        /// Public property for Line Qty
        /// </summary>
        public float LineQty
        {
            get { return iLineQty; }
            set { iLineQty = value; }
        }

        /// <summary>
        /// Public accessor for the Facing
        /// </summary>
        public WindowFacing Facing
        {
            get { return facing; }
            set { facing = value; }
        }

        /// <summary>
        /// Public accessor for the ErrorIfNoMatchingData property
        /// </summary>
        public bool ErrorIfNoMatchingData
        {
            get { return bErrorIfNoMatchingData; }
            set { bErrorIfNoMatchingData = value; }
        }

        /// <summary>
        /// Public accessor for the StackedUnits array
        /// </summary>
        public EDIConfiguratorDataList StackedUnits
        {
            get { return alStackedUnits; }
            set { alStackedUnits = value; }
        }

        /// <summary>
        /// Public property to hold the Total List Price of this configuration.  NOTE: This property is neither PULLED from (IF NECESSARY) nor PUSHED back into the cWindowOption of the EDWindow object in Glass workspaces, nor is it stored in the QWOptions DB table in QLine situations.  It is provided here as a convenience for serialization/deserialzation.
        /// </summary>
        public float TotalListPrice { get; set; }

        public string PKTestName { get; set; }

        public bool WSGrowSize { get; set; }

        #endregion

        #region Serialization

        /// <summary>
        /// Builds an object serialization for use in history entries
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // Each nested list writes its own XML into its own string, and that string is inserted
            // with WriteRaw, so the nested text is not escaped again.
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("EDIData");
            IFormatProvider myCIintl_en = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("WSID");
            myXmlTextWriter.WriteString(iWSID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("NumberWide");
            myXmlTextWriter.WriteString(iNumberWide.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("GrillePattern");
            myXmlTextWriter.WriteString(sGrillePattern.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineQty");
            // LineQty and TotalListPrice are written with the invariant culture, so 1.5 is always
            // written as "1.5" and never as "1,5".
            myXmlTextWriter.WriteString(iLineQty.ToString(myCIintl_en));
            myXmlTextWriter.WriteEndElement();
            
            myXmlTextWriter.WriteStartElement("facing");
            // Facing is stored as its integer value, and LoadSerialization casts it back, so
            // renumbering WindowFacing would change what stored entries mean.
            myXmlTextWriter.WriteString(Convert.ToInt32(facing).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ErrorIfNoMatchingData");
            myXmlTextWriter.WriteString(ErrorIfNoMatchingData.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("StainedGlassPart");
            myXmlTextWriter.WriteString(StainedGlassPart.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Questions");
            // The question, dimension and stacked unit elements are always written, even when
            // empty, because the loader reads Questions and Dimensions without a null check.
            myXmlTextWriter.WriteRaw(alQuestions.GetSerialization());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Dimensions");
            myXmlTextWriter.WriteRaw(alDimensions.GetSerialization());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("StackedUnits");
            myXmlTextWriter.WriteRaw(alStackedUnits.GetSerialization());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("TotalListPrice");
            myXmlTextWriter.WriteString( TotalListPrice.ToString( myCIintl_en ) );
            myXmlTextWriter.WriteEndElement();

            // PKTestName is left out when it is empty; the loader then keeps the value already on
            // the object.
            if (!String.IsNullOrEmpty(PKTestName))
            {
                myXmlTextWriter.WriteStartElement("PKTestName");
                myXmlTextWriter.WriteString(PKTestName.ToString(myCIintl_en));
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteStartElement("WSGrowSize");
            myXmlTextWriter.WriteString(WSGrowSize.ToString(myCIintl_en));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the object from a history entry serialization
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(string serialization)
        {
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(serialization);
			XmlNode node = xmlDoc.DocumentElement;

            // The document element is passed on, so the string must have EDIData, or some other
            // element holding the same children, as its root.
            LoadSerialization(node);
        }

        /// <summary>
        /// Loads an object from an XmlNode Serialization string
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(XmlNode node)
        {
            // Numbers are parsed with the invariant culture unless the root element has a
            // CultureInfo attribute; in that case that culture is used for LineQty and
            // TotalListPrice.
            IFormatProvider myCIintl = CultureInfo.InvariantCulture;

            if (node.Attributes != null)
            {
                XmlNode cultNode = node.Attributes.GetNamedItem("CultureInfo");
                if (cultNode != null)
                    myCIintl = new CultureInfo(cultNode.Value, true);
            }

            // WSID, NumberWide, GrillePattern, LineQty, facing, Questions and Dimensions are read
            // without null checks, so a missing element throws a NullReferenceException.
            XmlNode tmpNode = node.SelectSingleNode("WSID");
            WSID = int.Parse(tmpNode.InnerText);
            tmpNode = node.SelectSingleNode("NumberWide");
            NumberWide = int.Parse(tmpNode.InnerText);
            tmpNode = node.SelectSingleNode("GrillePattern");
            this.sGrillePattern = tmpNode.InnerText;
            tmpNode = node.SelectSingleNode("LineQty");
            //Parse number based on regional settings.  This is the same regional setting the Buyer used to build the quote.  The Salesman might
            //have different regional settings from the Buyer, which we want to honor.
            iLineQty = float.Parse(tmpNode.InnerText, myCIintl);
            tmpNode = node.SelectSingleNode("facing");
            facing = (WindowFacing)(int.Parse(tmpNode.InnerText));
            // Elements read under a null check may be missing; the field then keeps its current
            // value, which on a new object is the constructor default.
            tmpNode = node.SelectSingleNode("ErrorIfNoMatchingData");
            if (tmpNode != null)
            {
                bErrorIfNoMatchingData = Boolean.Parse(tmpNode.InnerText);
            }
            tmpNode = node.SelectSingleNode("StainedGlassPart");
            if (tmpNode != null)
                StainedGlassPart = tmpNode.InnerText;
            tmpNode = node.SelectSingleNode("Questions");
            // The lists are appended to and not cleared, so loading into an object that already
            // has items duplicates them.
            alQuestions.LoadSerialization(tmpNode.InnerXml);
            tmpNode = node.SelectSingleNode("Dimensions");
            alDimensions.LoadSerialization(tmpNode.InnerXml);
            tmpNode = node.SelectSingleNode("StackedUnits");
            // StackedUnits is optional on load, so serializations written without stacked units
            // still load.
            if (tmpNode != null)
                alStackedUnits.LoadSerialization(tmpNode.InnerXml);
            tmpNode = node.SelectSingleNode("TotalListPrice");

            //Parse number based on regional settings.  This is the same regional setting the Buyer used to build the quote.
            //The Salesman might have different regional settings from the Buyer, which we want to honor.
            if ( tmpNode != null )
                TotalListPrice = float.Parse(tmpNode.InnerText, myCIintl);
            tmpNode = node.SelectSingleNode("PKTestName");
            if ( tmpNode != null )
                PKTestName = tmpNode.InnerText.ToString(myCIintl);
            tmpNode = node.SelectSingleNode("WSGrowSize");
            if (tmpNode != null)
                WSGrowSize = bool.Parse(tmpNode.InnerText);
        }

        #endregion
    }
}

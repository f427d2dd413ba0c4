using System;
using System.Collections;
using System.Diagnostics.CodeAnalysis;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// This class is used to compare GrilleData, so the array can be sorted.
    /// </summary>
    public class GrilleDataComparer : IComparer
    {
        /// <summary>
        /// Used to compare GrilleData Parameters for sorting.
        /// </summary>
        /// <param name="obj1">first parameter to compare</param>
        /// <param name="obj2">second to compare</param>
        /// <returns>int, one of the following:
        /// -1 - obj1 comes first in ascending sort
        /// 0 - equal
        /// 1 - obj2 comes first in ascending sort
        /// </returns>
        public int Compare(object obj1, object obj2)
        {
            // When either argument is null the result is 0, so null counts as equal to any item.
            if (obj1 !=  null && obj2 != null)
            {
                // An argument that is not a GrilleData throws InvalidCastException.
                GrilleData data1 = (GrilleData)obj1;
                GrilleData data2 = (GrilleData)obj2;
                // String.Compare here is case-sensitive and uses the current culture, so the sort
                // order can differ between cultures.
                return String.Compare(data1.Name, data2.Name);
            }
            return 0;
        }
    }

    /// <summary>
    /// This class is used to hold both the ArrayList of GrilleData items,
    /// the array holds the grille information.  GrilleData is used to hold the
    /// name of the grille item, and the actual value.
    /// </summary>
    public class GrilleDataList : ParadigmPlusArrayList
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public GrilleDataList()
        {
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="capacity">Initial capacity.</param>
        public GrilleDataList(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="collection">
        /// The system.collections.icollection is the collection of GrilleData
        /// objects.
        /// </param>
        public GrilleDataList(ICollection collection)
            : base(collection)
        {
        }

        /// <summary>
        /// The index value on the this object is overridden to allow the user to
        /// specify the item wanted based on the integer index of the contained ArrayList.
        /// If a GrilleData object is input for a particular index, the item is cast
        /// from the base and stored in the array.  If the
        /// index is greater than or equal to the size of the contained
        /// ArrayList, then the input is automatically added, the  arraylist 
        /// is expanded, and the sizes are set accordingly.  This is done instead of 
        /// having the user add an item then set the value.
        /// </summary>
        /// <param name="indexin">index to the item</param>
        /// <value>Gets and Sets the Grille Data at the indexin</value>
        [SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]        
        public GrilleData this[int indexin]
        {
            get
            {
                // An element that is not a GrilleData throws InvalidCastException on read.
                return (GrilleData)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }
        
        /// <summary>
        /// This function Sorts the GrilleData by the name.
        /// </summary>
        public void SortMe()
        {
            // Items are sorted by Name using the comparer above.
            this.Sort(new GrilleDataComparer());
        }

        /// <summary>
        /// Sets the Grille Data in the array list.
        /// </summary>
        /// <value>Gets and Sets the Grille to the named value</value>
        public GrilleData this[string name]
        {
            get
            {
                // The lookup is by the key that GetKey returns, which is the item's Name.
                return (GrilleData)this.GetValueForKey(name);
            }
            set
            {
                this.SetValueForKey(name, value);
            }
        }

        /// <summary>
        /// This method implements the abstract method of the base collection getkey,
        /// used by the adding and removing of items into the list, so the user can
        /// access the item by index or key.
        /// </summary>
        /// <param name="target">the object for which the key is desired</param>
        /// <returns>the key for the specified object</returns>
        protected override string GetKey(object target)
        {
            // The key is Name; a null target throws NullReferenceException.
            return ((GrilleData)target).Name;
        }

        /// <summary>
        /// This method restores the GrilleData by reading the Serialized string
        /// passed in.
        /// </summary>
        /// <param name="rootNode">root node that contains the items</param>
        /// <param name="includeQAVisibility">if the serializer should include Question Answer visibility flag</param>
        /// <param name="resolveADPStockUnitMatching">if the method should use ADP Stock Unit Matching or not</param>
        public void LoadSerialization(XmlNode rootNode, bool includeQAVisibility, bool resolveADPStockUnitMatching)
        {
            // Loaded items are appended, so loading into a non-empty list keeps the earlier
            // entries.
            foreach (XmlNode childnode in rootNode.ChildNodes)
            {
                // The flags are set before loading so each item serializes later with the same
                // settings the list was loaded with.
                GrilleData newitem = new GrilleData
                                         {
                                             IncludeQAVisibilityFlag = includeQAVisibility, 
                                             ResolveADPStockUnitMatching = resolveADPStockUnitMatching
                                         };
                newitem.LoadSerialization(childnode);
                this.Add(newitem);
            }
        }
   
        /// <summary>
        /// This method restores the GrilleData by reading the Serialized string
        /// passed in.  
        /// </summary>
        /// <param name="sXML">serialized xml</param>
        /// <param name="includeQAVisibility">a flag indicating whether serializer should include Question Answer Visibility</param>
        /// <param name="resolveADPStockUnitMatching">if the method should use ADP Stock Unit Matching or not</param>
        public void LoadSerialization(string sXML, bool includeQAVisibility, bool resolveADPStockUnitMatching)
        {
            XmlDocument dom = new XmlDocument();
            // With a null resolver the parser does not fetch external DTDs or entities named in
            // the text.
            dom.XmlResolver = null;
            dom.LoadXml(sXML);
            // The items are read from the children of the root element, the one GetSerialization
            // writes as gds.
            this.LoadSerialization(dom.DocumentElement, includeQAVisibility, resolveADPStockUnitMatching);
        }
   
        /// <summary>
        /// This method returns an XML serialized string representing the attributes of the item
        /// (the grille data).  
        /// </summary>
        /// <param name="forHashCode">if the serialization is performed for hash code</param>
        /// <param name="resolveADPStockUnitMatching">if the method should use ADP Stock Unit Matching or not</param>
        /// <returns>serialized xml string</returns>
        public string GetSerialization(bool forHashCode, bool resolveADPStockUnitMatching)
        {
            PKSerializationParams serParams = new PKSerializationParams();
            serParams.ForHashCode = forHashCode;
            serParams.ResolveADPStockUnitMatching = resolveADPStockUnitMatching;
            return this.GetSerialization(serParams);
        }
        
        /// <summary>
        /// This method returns an XML serialized string representing the attributes of the item
        /// (the grille data).  
        /// </summary>
        /// <param name="SerParams">Serialization Parameters form GetKey</param>
        /// <param name="myXmlTextWriter">the xml writer</param>
        public void GetSerialization(PKSerializationParams SerParams, XmlWriter myXmlTextWriter)
        {
            // The items are written in list order inside gds, and loading restores that order.
            myXmlTextWriter.WriteStartElement("gds");
            foreach (GrilleData item in this)
            {
                item.GetSerialization(SerParams, myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// This method returns an XML serialized string representing the attributes of the item
        /// (the grille data).  
        /// </summary>
        /// <param name="SerParams">Serialization Parameters form GetKey</param>
        /// <returns>serialized xml string</returns>
        [SuppressMessage("Microsoft.Design", "CA1065:Do not raise exceptions in unexpected locations")]
        public string GetSerialization(PKSerializationParams SerParams)
        {
            // The result is one gds element holding every item, written with the shared settings
            // from XmlSettingHelper.
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings oWriterSettings = XmlSettingHelper.GetSettings();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(sb, oWriterSettings))
            {
                this.GetSerialization(SerParams, myXmlTextWriter);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return sb.ToString();
            } 
        }
    }
}

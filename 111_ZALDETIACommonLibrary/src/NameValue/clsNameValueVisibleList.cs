/*
 * A list of clsNameValueVisible items with helpers that total their values, pick out subsets,
 * group them by Grouper, and turn them into and back from XML strings. The subset and grouping
 * methods return new lists that share the same item objects, while Clone and the cloning
 * constructors copy each item. Binary serialization is done by the base list, which this class
 * tells its version and item type.
 */
using System;
using System.Text;
using System.Xml;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

namespace ZALDETIA.CommonLibrary.NameValue;

public class clsNameValueVisibleList : WELLERIABinarySerializationList<clsNameValueVisible>, ICloneable
{
    #region Constructors

    public clsNameValueVisibleList()
    {
    }

    public clsNameValueVisibleList(int capacity)
        : base(capacity)
    {
    }

    public clsNameValueVisibleList(IEnumerable<clsNameValueVisible> collection)
        : base(collection)
    {
    }

    public clsNameValueVisibleList(ArrayList collection)
        : this(collection, false)
    {
    }

    /// <summary>
    /// Each element is cast to clsNameValueVisible, so any other element type throws
    /// InvalidCastException. Passing Clone as true copies each item; false shares the caller's
    /// items.
    /// </summary>
    public clsNameValueVisibleList(ArrayList collection, bool Clone)
        : base(collection.Capacity)
    {
        foreach (clsNameValueVisible o in collection)
        {
            Add(Clone ? (clsNameValueVisible)o.Clone() : o);
        }
    }

    public clsNameValueVisibleList(clsNameValueVisibleList collection, bool Clone)
        : base(collection.Capacity)
    {
        foreach (clsNameValueVisible o in collection)
        {
            Add(Clone ? (clsNameValueVisible)o.Clone() : o);
        }
    }

    #endregion

    #region ICloneable

    /// <summary>
    /// Deep copy through each item's own Clone, so edits to the copy do not reach this list's
    /// items.
    /// </summary>
    public object Clone()
    {
        var retval = new clsNameValueVisibleList(Count);
        foreach (clsNameValueVisible pair in this)
        {
            retval.Add((clsNameValueVisible)pair.Clone());
        }
        return retval;
    }

    #endregion

    #region Additional Properties

    /// <summary>
    /// Sum of ValueD, or 0 for an empty list, e.g. 2000 + 3000 = 5000; ModGroup uses it for list
    /// price and discount totals.
    /// </summary>
    public double TotalAmount
    {
        get
        {
            double retVal = 0;
            foreach (clsNameValueVisible pair in this)
            {
                retVal += pair.ValueD;
            }
            return retVal;
        }
    }

    #endregion

    #region Additional Methods

    /// <summary>
    /// The returned list shares the matching items.
    /// </summary>
    public clsNameValueVisibleList GetAllCustomValues()
    {
        var retval = new clsNameValueVisibleList();
        foreach (clsNameValueVisible pair in this)
        {
            if (pair.Custom)
            {
                retval.Add(pair);
            }
        }
        return retval;
    }

    /// <summary>
    /// Exact, case-sensitive match on Grouper.
    /// </summary>
    public clsNameValueVisibleList Subset(string Grouper)
    {
        var retval = new clsNameValueVisibleList(Count);
        foreach (clsNameValueVisible pair in this)
        {
            if (pair.Grouper == Grouper)
            {
                retval.Add(pair);
            }
        }
        return retval;
    }

    public clsNameValueVisibleList SubsetVisible(bool visible)
    {
        var retval = new clsNameValueVisibleList(Count);
        foreach (clsNameValueVisible pair in this)
        {
            if (pair.Visible == visible)
            {
                retval.Add(pair);
            }
        }
        return retval;
    }

    public clsNameValueVisibleList SubsetName(string Name, StringComparison Comparison)
    {
        var retval = new clsNameValueVisibleList(Count);
        foreach (clsNameValueVisible pair in this)
        {
            // Compares names with the given StringComparison.
            if (pair.Name.Equals(Name, Comparison))
            {
                retval.Add(pair);
            }
        }
        return retval;
    }

    public Dictionary<string, clsNameValueVisibleList> IndexByGroup()
    {
        // Every item lands in exactly one list, and a null grouper is filed under the empty key.
        // The lists share the items with this list.
        var retval = new Dictionary<string, clsNameValueVisibleList>(Capacity);
        foreach (clsNameValueVisible pair in this)
        {
            clsNameValueVisibleList lst;
            string Grouper = pair.Grouper;
            if (Grouper == null)
            {
                Grouper = string.Empty;
            }
            // ReSharper disable UnusedVariable
            if (!retval.TryGetValue(Grouper, out lst))
            {
                lst = new clsNameValueVisibleList();
                retval.Add(Grouper, lst);
            }
            lst.Add(pair);
            // ReSharper restore UnusedVariable
        }
        return retval;
    }

    public void RemoveGroup(string Grouper)
    {
        // Walks backwards so RemoveAt does not shift items that are not yet checked.
        for (int i = Count - 1; i >= 0; --i)
        {
            if (this[i].Grouper == Grouper)
            {
                RemoveAt(i);
            }
        }
    }

    #endregion

    #region Serialization

    /// <summary>
    /// Writes a NameValueVisibles root with one NameValueVisible element per item. The
    /// StringBuilder is read only after Flush and Close, so all output is in it.
    /// </summary>
    public string GetSerialization(bool IsPriceMod)
    {
        var myStringBuilder = new StringBuilder();
        XmlWriter myXmlTextWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings());

        myXmlTextWriter.WriteStartElement("NameValueVisibles");
        foreach (clsNameValueVisible n in this)
        {
            n.WriteSerialization("NameValueVisible", myXmlTextWriter, IsPriceMod);
        }
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.Flush();
        myXmlTextWriter.Close();
        return myStringBuilder.ToString();
    }

    public void LoadSerialization(string XML, bool IsPriceMod)
    {
        var doc = new XmlDocument();
        // Appends to any items already in the list rather than replacing them; only element
        // children of the root become items.
        doc.LoadXml(XML);
        XmlNodeList nodes = doc.DocumentElement.ChildNodes;
        foreach (XmlNode tmpNode in nodes)
        {
            if (tmpNode.NodeType == XmlNodeType.Element)
            {
                var n = new clsNameValueVisible();
                n.LoadSerialization(tmpNode, IsPriceMod);
                Add(n);
            }
        }
    }

    public static string[] GetSerialization(clsNameValueVisibleList[] Lists, bool IsPriceMod)
    {
        // A null input returns null. Null entries stay null at the same index, so positions line
        // up with the static LoadSerialization.
        if (Lists == null)
        {
            return null;
        }

        var retVal = new string[Lists.Length];
        for (int i = 0; i < Lists.Length; i++)
        {
            if (Lists[i] != null)
            {
                retVal[i] = Lists[i].GetSerialization(IsPriceMod);
            }
        }
        return retVal;
    }

    public static clsNameValueVisibleList[] LoadSerialization(string[] XMLs, bool IsPriceMod)
    {
        // A null input returns null, and null strings leave null lists at the same index.
        if (XMLs == null)
        {
            return null;
        }
        var retVal = new clsNameValueVisibleList[XMLs.Length];
        for (int i = 0; i < XMLs.Length; i++)
        {
            if (XMLs[i] != null)
            {
                retVal[i] = new clsNameValueVisibleList();
                retVal[i].LoadSerialization(XMLs[i], IsPriceMod);
            }
        }
        return retVal;
    }

    #endregion

    #region WELLERIABinarySerialization members

    /// <summary>
    /// Handed to the base list through BinarySerializeVersion.
    /// </summary>
    private const int m_iBinarySerializeVersion = 1;

    protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }

    protected override Type ChildObjectType { get { return typeof(clsNameValueVisible); } }

    #endregion
}

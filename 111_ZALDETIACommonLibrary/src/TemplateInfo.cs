/*
 * Represents one node of a template tree: a clsTemplate, its line items, a list of child option
 * nodes of the same type, and selection and total state. Rolling up, resetting totals, searching
 * by quote ID, checking or disabling selections and collecting quote IDs all recurse through
 * Options, visiting a node before its children. XML output embeds the raw XML produced by
 * clsTemplate, the line-item list and TemplateInfoList. It writes the flag and total elements only
 * when they differ from the constructor defaults, and the loader relies on those defaults for
 * anything absent. Binary output writes the node's own fields first, then passes the same writer
 * to the template, line items and options in that order.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class is a wrapper class for a tempalte object; it helps with 
    /// hierarchical organization
    /// </summary>
    public class TemplateInfo : WELLERIABinarySerialization
    {
        #region Static Binary Serialize
        /// <summary>
        /// Version tag written first in the binary form; a mismatch on load throws.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = (Int16)1;
        #endregion

        #region Constructor

        /// <summary>
        /// Template and both collections are created here so Clone and both loaders can write into
        /// them without null checks. Selectable starts true, which is also the value assumed when
        /// the XML has no Selectable element.
        /// </summary>
        public TemplateInfo()
        {
            this.Template = new clsTemplate();
            this.LineItems = new TemplateLineItemInfoList();
            this.Options = new TemplateInfoList();
            this.Selectable = true;
        }

        #endregion

        #region Properties

        public clsTemplate Template { get; set; }
        public TemplateLineItemInfoList LineItems { get; set; }
        public TemplateInfoList Options { get; set; }
        
        public string QuoteName { get; set; }

        public bool Selected { get; set; }
        public bool Selectable { get; set; }

        public bool RolledUp { get; set; }
        public double RetentionTotal { get; set; }

        #endregion
        #region Methods

        /// <summary>
        /// Returns null when QuoteName was never set.
        /// </summary>
        public override string ToString()
        {
            return this.QuoteName;
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns></returns>
        public TemplateInfo Clone()
        {
            // Template fields are copied into the new clsTemplate rather than sharing the
            // reference. Options are cloned node by node through TemplateInfoList.Clone, so the
            // whole option subtree is duplicated.
            TemplateInfo newInfo = new TemplateInfo();

            newInfo.Template.ID = this.Template.ID;
            newInfo.Template.Active = this.Template.Active;
            newInfo.Template.Name = this.Template.Name;
            newInfo.Template.Description = this.Template.Description;
            newInfo.Template.ClientID = this.Template.ClientID;
            newInfo.Template.QuoteID = this.Template.QuoteID;
            newInfo.QuoteName = this.QuoteName;
            newInfo.Selected = this.Selected;
            newInfo.Selectable = this.Selectable;
            newInfo.RolledUp = this.RolledUp;
            newInfo.RetentionTotal = this.RetentionTotal;

            newInfo.Options = this.Options.Clone();
            newInfo.LineItems = this.LineItems.Clone();

            return newInfo;
        }

        /// <summary>
        /// Sets the rolled up.
        /// </summary>
        /// <param name="rolledUp">if set to <c>true</c> [rolled up].</param>
        public void SetRolledUp(bool rolledUp)
        {
            // Applies the same flag to this node and every descendant.
            this.RolledUp = rolledUp;

            foreach (TemplateInfo templateInfo in this.Options)
            {
                templateInfo.SetRolledUp(rolledUp);                    
            }
        }

        /// <summary>
        /// Resets the retention totals.
        /// </summary>
        public void ResetRetentionTotals()
        {
            // Sets the total to 0 on this node and every descendant.
            this.RetentionTotal = 0;
            foreach (TemplateInfo templateInfo in this.Options)
            {
                templateInfo.ResetRetentionTotals();
            }
        }

        /// <summary>
        /// Finds the option by quote ID.
        /// </summary>
        /// <param name="gQuoteID">The quote ID.</param>
        /// <returns></returns>
        public TemplateInfo FindOptionByQuoteID(Guid gQuoteID)
        {
            // Depth-first search, checking a node before its children, that returns the first node
            // whose template has the given quote ID, or null. For example, with root quote A,
            // options B and C, and D under B, searching for D checks A, then B, then D, and never
            // visits C.
            TemplateInfo templateInfo = null;

            if (this.Template.QuoteID == gQuoteID)
            {
                templateInfo = this;
            }
            else
            {
                foreach (TemplateInfo oiTempInfo in Options)
                {
                    templateInfo = oiTempInfo.FindOptionByQuoteID(gQuoteID);
                    if (templateInfo != null)
                        break;
                }
            }

            return templateInfo;
        }

        /// <summary>
        /// This is a recursive function that makes sure that every selected option
        /// is of a selectable type.  Specifically, if one of the selected options is
        /// non-selectable, we want to force a selection-change update.
        /// </summary>
        /// <returns>A boolean value indicating if there are non-selectable items in
        /// the current list.</returns>
        public bool CheckForUnselectedOptions()
        {
            // Returns true as soon as this node or any descendant is Selected but not Selectable,
            // without visiting the remaining options.
            if ((this.Selected == true) &&
                (this.Selectable == false))
                return true;

            foreach (TemplateInfo info in this.Options)
            {
                if (info.CheckForUnselectedOptions())
                    return true;
            }

            return false;
        }

        /// <summary>
        /// this a recursive function that disables any quote items that are currently selected.
        /// </summary>
        public void DisableSelectedOptions()
        {
            // Makes every selected node in the subtree unselectable while leaving Selected set. As
            // a result, CheckForUnselectedOptions on the same tree returns true afterwards
            // whenever any node in it was selected.
            if (this.Selected == true)
                this.Selectable = false;

            foreach (TemplateInfo info in this.Options)
            {
                info.DisableSelectedOptions();
            }
        }

        /// <summary>
        /// Compares the templates by quote name.
        /// </summary>
        /// <param name="x">The x.</param>
        /// <param name="y">The y.</param>
        /// <returns></returns>
        public static int CompareTemplatesByQuoteName(TemplateInfo x, TemplateInfo y)
        {
            // Null sorts before non-null and two nulls compare equal. Otherwise string.CompareTo
            // is used, which is culture-sensitive. The signature fits a Comparison<TemplateInfo>
            // for List.Sort.
            if (x == null)
            {
                if (y == null)
                {
                    return 0;
                }
                else
                {
                    return -1;
                }
            }
            else
            {
                if (y == null)
                {
                    return 1;
                }
                else
                {
                    return x.QuoteName.CompareTo(y.QuoteName);
                }
            }
        }

        /// <summary>
        /// This recursive function returns a list of quote IDs associated with this
        /// template and all of its children 
        /// </summary>
        /// <returns>An arraylist containing the selected quote IDs</returns>
        public ArrayList GetQuoteIDs()
        {
            // Collects boxed Guids with this node's quote ID first, then each option's subtree in
            // order. Duplicates and Guid.Empty are kept. For a tree A(B(D), C) the result is A, B,
            // D, C.
            ArrayList al = new ArrayList();

            al.Add(this.Template.QuoteID);
            foreach (TemplateInfo templateInfo in Options)
            {
                al.AddRange(templateInfo.GetQuoteIDs());
            }
            return al;
        }

        #region Serialization

        /// <summary>
        /// Gets the XML serialization.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            CultureInfo ci = CultureInfo.InvariantCulture;
            
            xw.WriteStartElement("TemplateInfo");

            // Each nested object returns its own complete XML string, inserted verbatim with
            // WriteRaw. This writer neither escapes nor validates that text.
            xw.WriteRaw(this.Template.GetSerialization());

            // Empty LineItems and Options are omitted, and on load the constructor's empty
            // collections remain in place.
            if (this.LineItems.Count > 0)
                xw.WriteRaw(this.LineItems.GetSerialization());

            if (this.Options.Count > 0)
            {
                xw.WriteRaw(this.Options.GetSerialization());
            }

            if (!String.IsNullOrEmpty(this.QuoteName))
            {
                xw.WriteStartElement("QuoteName");
                xw.WriteString(this.QuoteName.ToString());
                xw.WriteEndElement();
            }

            // Only non-default values are written: Selected and RolledUp when true, Selectable
            // when false, and RetentionTotal when above zero. A zero or negative total is omitted
            // and reads back as 0 on a new instance.
            if (this.Selected == true)
            {
                xw.WriteStartElement("Selected");
                xw.WriteString(this.Selected.ToString());
                xw.WriteEndElement();
            }

            if (this.Selectable != true)
            {
                xw.WriteStartElement("Selectable");
                xw.WriteString(this.Selectable.ToString());
                xw.WriteEndElement();
            }

            if (this.RolledUp == true)
            {
                xw.WriteStartElement("RolledUp");
                xw.WriteString(this.RolledUp.ToString());
                xw.WriteEndElement();
            }

            if (this.RetentionTotal > 0)
            {
                xw.WriteStartElement("RetentionTotal");
                // Invariant culture keeps "." as the decimal point, so 1234.5 is written as
                // "1234.5", matching the invariant parse in the loader.
                xw.WriteString(this.RetentionTotal.ToString(ci));
                xw.WriteEndElement();
            }
            
            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the XML serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            XmlNode root = doc.DocumentElement;

            LoadSerialization(root);
        }
        /// <summary>
        /// This function loads the object based on the serialized xml string
        /// </summary>
        /// <param name="node">XmlNode for the root of the item in question(this object)</param>
        public void LoadSerialization(XmlNode node)
        {
            // Missing elements leave current values, so the omitted defaults only hold when
            // loading into a freshly constructed instance. Each nested section is passed on as
            // OuterXml and reparsed by its own loader.
            XmlNode child;

            IFormatProvider provider = CultureInfo.InvariantCulture;

            child = node.SelectSingleNode("clsTemplate");
            if (child != null)
            {
                Template.LoadSerialization(child.OuterXml);
            }

            child = node.SelectSingleNode("TemplateLineItemInfoList");
            if (child != null)
            {
                LineItems.LoadSerialization(child.OuterXml);
            }

            child = node.SelectSingleNode("TemplateInfoList");
            if (child != null)
            {
                // TemplateInfoList.LoadSerialization clears the list before adding, so existing
                // options are replaced rather than appended to.
                Options.LoadSerialization(child.OuterXml);
            }

            child = node.SelectSingleNode("QuoteName");
            if (child != null)
            {
                QuoteName = child.InnerText;
            }

            child = node.SelectSingleNode("Selected");
            bool boolValue;
            // Text that Boolean.TryParse rejects leaves the current value instead of throwing. The
            // same holds for Selectable, RolledUp and RetentionTotal below.
            if ((child != null) &&
                (Boolean.TryParse(child.InnerText, out boolValue)))
            {
                Selected = boolValue;
            }

            child = node.SelectSingleNode("Selectable");
            bool boolValue2;
            if ((child != null) &&
                (Boolean.TryParse(child.InnerText, out boolValue2)))
            {
                Selectable = boolValue2;
            }

            child = node.SelectSingleNode("RolledUp");
            bool boolValue3;
            if ((child != null) &&
                (Boolean.TryParse(child.InnerText, out boolValue3)))
            {
                RolledUp = boolValue3;
            }

            child = node.SelectSingleNode("RetentionTotal");
            double doubleValue;
            if ((child != null) &&
                (Double.TryParse(child.InnerText, NumberStyles.Float, provider, out doubleValue)))
            {
                RetentionTotal = doubleValue;
            }
        }

        #region Binary Serialization
        /// <summary>
        /// Writes QuoteName, the three flags and RetentionTotal, then the template, line items and
        /// options into the same writer. LoadBinarySerialization reads them in exactly this order,
        /// so any change must be mirrored there. Unlike the XML form, a negative or zero total is
        /// kept.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(this.QuoteName);
            writer.Write(this.Selected);
            writer.Write(this.Selectable);
            writer.Write(this.RolledUp);
            writer.Write(this.RetentionTotal);

            Template.GetBinarySerialization(writer);
            this.LineItems.GetBinarySerialization(writer);
            this.Options.GetBinarySerialization(writer);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.QuoteName = reader.ReadOptimizedString();
            this.Selected = reader.ReadBoolean();
            this.Selectable = reader.ReadBoolean();
            this.RolledUp = reader.ReadBoolean();
            this.RetentionTotal = reader.ReadDouble();

            // Nested objects read from the shared reader in the order they were written. The
            // options read recurses through the whole subtree.
            Template.LoadBinarySerialization(reader);
            this.LineItems.LoadBinarySerialization(reader);
            Options.LoadBinarySerialization(reader);

            // Closes the reader only on a top-level load, leaving it open when a parent is still
            // reading.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
        #endregion
        #endregion
    }
}

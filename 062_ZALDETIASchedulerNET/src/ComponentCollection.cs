/*
 * Holds the Component objects for a job as a List, with deep cloning and XML writing and reading
 * of the whole set. GenerateXML and GetSerialization each wrap every member's XML in one
 * Components element. LoadSerialization reads that element back, creating one Component per child
 * node.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// This collection holds all the components for a Job
    /// </summary>
    public class ComponentCollection : List<Component>
    {
        /// <summary>
        /// Indexed Component[0..Count-1]
        /// </summary>
        public new Component this[int index]
        {
            get
            {
                return base[index];
            }
            set
            {
                base[index] = value;
            }
        }

        /// <summary>
        /// clone all the lineitems
        /// </summary>
        /// <returns></returns>
        public ComponentCollection CloneMe()
        {
            // Each member is cloned through Component.CloneMe, so the new list shares no Component
            // objects with this one.
            ComponentCollection col = new ComponentCollection();

            for (Int32 i = 0; i < Count; i++)
            {
                Component li = (Component)this[i];
                col.Add(li.CloneMe());
            }

            return col;
        }

        /// <summary>
        /// Generates XML about the ComponentCollection
        /// </summary>
        /// <returns></returns>
        public string GenerateXML()
        {
            StringBuilder buf = new StringBuilder();
            using (XmlWriter xml = XmlWriter.Create(buf, XmlSettingHelper.GetSettings()))
            {
                xml.WriteStartElement("Components");

                for (Int32 i = 0; i < Count; i++)
                {
                    Component li = (Component)this[i];

                    // Each member contributes its XML without its own nested collection, since
                    // Component.GenerateXML() leaves it out.
                    xml.WriteRaw(li.GenerateXML());
                }

                xml.WriteEndElement();

                xml.Flush();
                xml.Close();
            }

            return buf.ToString();
        }

        /// <summary>
        /// Gives the same output as GenerateXML, because Component.GetSerialization calls that same
        /// method.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder buf = new StringBuilder();
            using (XmlWriter xml = XmlWriter.Create(buf, XmlSettingHelper.GetSettings()))
            {
                xml.WriteStartElement("Components");

                for (Int32 i = 0; i < Count; i++)
                {
                    Component li = (Component)this[i];

                    xml.WriteRaw(li.GetSerialization());
                }

                xml.WriteEndElement();

                xml.Flush();
                xml.Close();
            }

            return buf.ToString();
        }

        /// <summary>
        /// For loading the state
        /// </summary>
        public string LoadSerialization(XmlNode Node)
        {
            try
            {
                XmlNode node;

                // Node must be the parent of the Components element, such as the
                // ComponentCollection element that Component writes. If none is found, node is
                // null and the loop throws, so the exception text is returned.
                node = Node.SelectSingleNode("Components");


                // Items are appended, not replaced. The text Component.LoadSerialization returns
                // is not checked, so a child that fails is still added with the fields read before
                // its failure.
                foreach (XmlNode component in node.ChildNodes)
                {
                    Component c = new Component();

                    c.LoadSerialization(component);

                    this.Add(c);
                }
            }
            catch(Exception ex)
            {
                return ex.ToString();
            }

            return "";
        }
    }
}

/*
 * A filter pairs a FilterType with an untyped value and saves both through BaseSerialization,
 * which reflects over the class's public properties. The override of OnEventLoadSerialization
 * handles the enum property during loading: it converts the stored text to an integer and casts
 * it. GetSerialization writes a filter element into a writer supplied by the caller, so FilterList
 * keeps ownership of the writer and its output.
 */
using System;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET.InternalRequisition
{
    public class Filter : BaseSerialization
    {
        public ZALDETIA.SchedulerNET.InternalRequisition.FilterType m_Type;
        /// <summary>
        /// These public fields back the two properties; GetProperties returns only properties, so
        /// the reflected serialization does not see the fields.
        /// </summary>
        public object m_Value;
        public object Value
        {
            get { return m_Value; }
            set { m_Value = value; }
        }

        public ZALDETIA.SchedulerNET.InternalRequisition.FilterType Type
        {
            get { return m_Type; }
            set { m_Type = value; }
        }

        //Implement the OnEventLoadSerialization to handle the FilterType enum
        //==========================================================================
        protected override void OnEventLoadSerialization(object Object, System.Type ClassName,
            string PropertyType, string PropertyName, SerializationType eSerializationType, string Value)
        {
            //Always be sure that it is a Data Load before attempting to do anything
            if (eSerializationType == SerializationType.Data)
            {
                // Only the FilterType property type is handled here; other property types fall
                // through and nothing is done for them in this method.
                switch (PropertyType)
                {
                    case "ZALDETIA.SchedulerNET.InternalRequisition.FilterType":
                        {
                            // Finds the property by name and sets the converted value. For
                            // example, the text "2" becomes the FilterType member with value 2;
                            // non-numeric text makes Convert.ToInt32 throw.
                            ClassName.GetProperty(PropertyName).SetValue(Object, (ZALDETIA.SchedulerNET.InternalRequisition.FilterType)(Convert.ToInt32(Value)), null);
                            break;
                        }
                }
            }
        }

        public void LoadSerialization(string sXml)
        {
            System.Reflection.PropertyInfo[] Properties = this.GetType().GetProperties();
            // Passes this object and its runtime type, so the base class sets properties on this
            // instance.
            base.LoadSerialization(sXml, this.GetType(), this, Properties);
        }

        //==========================================================================
        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            oXmlTextWriter.WriteStartElement("filter");

            System.Reflection.PropertyInfo[] Properties = this.GetType().GetProperties();
            // The base class writes the property elements inside the filter element opened above,
            // before it is closed.
            base.GetSerialization(oXmlTextWriter, this.GetType(), this, Properties);
            oXmlTextWriter.WriteEndElement();
        }


    }
}

using System;
using System.Collections.Generic;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
    public class MultilevelBomWrapper
    {
        public MultilevelBomList CommonAssemblies 
        { 
            get; 
            set; 
        }

        public List<MultilevelBomList> WindowAssemblies 
        { 
            get; 
            set; 
        }

        //probably not needed, but just in case
        public String LineItemID
        {
            get;
            set;
        }

        public String Multi
        {
            get;
            set;
        }

        /// <summary>
        /// Currently the parent object does not provide a serialization method.  Instead, all child elements
        /// must call their GetSerialization methods explicitly and as needed.  That also applies to child objects
        /// any level deep.
        /// </summary>
        /// <returns></returns>
        public String GenerateBomXml(Boolean forHashing)
        {
            StringBuilder sb = new StringBuilder();

            //protective using statement
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                //<LineItemBOM>
                writer.WriteStartElement("LineItemBOM");


                //*Common Assemblies

                //<CommonBOMS>
                if (CommonAssemblies != null && CommonAssemblies.Count > 0)
                {
                    //ensure that common assemblies are in the correct order
                    CommonAssemblies.Sort();

                    writer.WriteStartElement("CommonBOMS");

                    foreach (MultilevelBom item in CommonAssemblies)
                    {
                        //<CommonBOM>
                        writer.WriteStartElement("CommonBOM");
                        //<MultilevelBom>
                        writer.WriteRaw(item.GetSerialization(forHashing));
                        //</MultilevelBom>
                        writer.WriteEndElement();
                        //</CommonBOM>
                    }

                    //</CommonBOMS>
                    writer.WriteEndElement();
                }



                //*Window Assemblies

                //<Windows>
                if (WindowAssemblies != null && WindowAssemblies.Count > 0)
                {
                    writer.WriteStartElement("Windows");

                    foreach (MultilevelBomList list in WindowAssemblies)
                    {
                        //ensure window assemblies are in the correct order
                        list.Sort();

                        //<Window>
                        writer.WriteStartElement("Window");

                        //<BOMS>
                        writer.WriteStartElement("BOMS");

                        foreach (MultilevelBom item in list)
                        {
                            //<BOM>
                            writer.WriteStartElement("BOM");
                            //<MultilevelBom>
                            writer.WriteRaw(item.GetSerialization(forHashing));
                            //</MultilevelBom>
                            writer.WriteEndElement();
                            //</BOM>
                        }

                        //</BOMS>
                        writer.WriteEndElement();
                        //</Window>
                        writer.WriteEndElement();
                    }

                    //</Windows>
                    writer.WriteEndElement();
                }

                //</LineItemBOM>
                writer.WriteEndElement();

                //protective flush
                writer.Flush();
            }

            //return but serialized xml out to the calling code
            return sb.ToString();
        }
    }
}

/*
 * Builds an XML string from a list of line-item BOM wrappers. For each wrapper it writes the
 * common assemblies and the per-window assembly lists, and each MultilevelBom writes itself
 * through its own GetSerialization. The rootName argument decides how many outer wrapper elements
 * are written, so a caller can get the full document or only an inner fragment. The method also
 * removes entries whose Exist flag is false from the wrapper's collections, so the call changes
 * the caller's model as well as producing text.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    public static class BOMHelper
    {
        public static string CreateNewXML(List<MultilevelBomWrapper> cpBOMModel, string rootName)
        {
            // A level of 0 writes both outer elements. For example, rootName "lineitemboms"
            // (compared case-insensitively) gives 1 and drops MultiLevelBillOfMaterials.
            // "LineItemBOM" with exactly one wrapper gives 2, so that single LineItemBOM element
            // becomes the document root. A null or empty rootName keeps 0.
            int exportTreeStartLevel = 0;
            if (rootName != null && rootName.Length > 0)
            {
                if (rootName.Equals("LineItemBOMs", StringComparison.CurrentCultureIgnoreCase))
                    exportTreeStartLevel = 1;
                else if (cpBOMModel.Count == 1 && rootName.Equals("LineItemBOM", StringComparison.CurrentCultureIgnoreCase))
                    exportTreeStartLevel = 2;
            }

            StringBuilder sb = new StringBuilder();
            // The writer settings come from XmlSettingHelper, the same source the part and
            // instruction string serializers use.
            System.Xml.XmlWriter myXmlWriter = System.Xml.XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            if (exportTreeStartLevel < 1)
                myXmlWriter.WriteStartElement("MultiLevelBillOfMaterials");

            if (exportTreeStartLevel < 2)
                myXmlWriter.WriteStartElement("LineItemBOMs");

            MultilevelBom oLineItemBOM;
            MultilevelBomList oWindowBOML;

            // Holds the index of the last entry seen in the current loop whose Exist is false; -1
            // means there is nothing to remove.
            int iRemove = -1;
            for (int i = 0; i < cpBOMModel.Count; i++)
            {
                MultilevelBomWrapper mbw = cpBOMModel[i];
                myXmlWriter.WriteStartElement("LineItemBOM");
                myXmlWriter.WriteAttributeString("Value", mbw.LineItemID);
                myXmlWriter.WriteAttributeString("Multi", mbw.Multi);

                {	// CommonAssemblies
                    myXmlWriter.WriteStartElement("CommonBOMS");
                    for (int j = 0; j < mbw.CommonAssemblies.Count; j++)
                    {
                        oLineItemBOM = mbw.CommonAssemblies[j];
                        if (oLineItemBOM.Exist)
                        {
                            myXmlWriter.WriteStartElement("CommonBOM");
                            oLineItemBOM.GetSerialization(myXmlWriter);
                            myXmlWriter.WriteEndElement();
                        }
                        else
                            iRemove = j;
                    }
                    // Removal waits until the loop has finished, so the indexes the loop walks do
                    // not shift while it runs.
                    if (iRemove != -1)
                    {
                        mbw.CommonAssemblies.RemoveAt(iRemove);
                        iRemove = -1;
                    }
                    myXmlWriter.WriteEndElement();
                }

                {	// WindowAssemblies
                    myXmlWriter.WriteStartElement("Windows");
                    iRemove = -1;
                    for (int j = 0; j < mbw.WindowAssemblies.Count; j++)
                    {
                        oWindowBOML = mbw.WindowAssemblies[j];

                        // A null window list is skipped and writes no Window element.
                        if (oWindowBOML != null)
                        {
                            myXmlWriter.WriteStartElement("Window");
                            myXmlWriter.WriteAttributeString("Value", oWindowBOML.windowValue);

                            myXmlWriter.WriteStartElement("BOMS");
                            for (int k = 0; k < oWindowBOML.Count; k++)
                            {
                                oLineItemBOM = oWindowBOML[k];
                                if (oLineItemBOM.Exist)
                                {
                                    myXmlWriter.WriteStartElement("BOM");
                                    oLineItemBOM.GetSerialization(myXmlWriter);
                                    myXmlWriter.WriteEndElement();
                                }
                                else
                                    iRemove = k;
                            }
                            if (iRemove != -1)
                            {
                                oWindowBOML.RemoveAt(iRemove);
                                iRemove = -1;
                            }
                            // Closes BOMS; the next end element closes Window.
                            myXmlWriter.WriteEndElement();

                            myXmlWriter.WriteEndElement();
                        }
                    }
                    myXmlWriter.WriteEndElement();
                }

                myXmlWriter.WriteEndElement();
            }

            // These end elements mirror the start conditions above, so the nesting balances for
            // every start level.
            if (exportTreeStartLevel < 2)
                myXmlWriter.WriteEndElement();

            if (exportTreeStartLevel < 1)
                myXmlWriter.WriteEndElement();

            // Flush and Close push any buffered output into the StringBuilder before it is read.
            myXmlWriter.Flush();
            myXmlWriter.Close();

            return sb.ToString();
        }
    }
}

/*
 * Collects PKBrandDependencies records, looked up by PK version, and merges brand IDs into them.
 * AddBrand and AddPKBrandDependenciesList find the record for a version, create it when absent,
 * and add only brand IDs it does not already hold. The lookup methods return the first record
 * whose PKVersion matches. Serialization wraps each record's own XML in a PKBrandDependenciesList
 * element, and loading appends one record per child element.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class PKBrandDependenciesList : List<PKBrandDependencies>
    {
        public PKBrandDependenciesList() { }

        public PKBrandDependenciesList(IEnumerable<PKBrandDependencies> items) : base(items) { }

        /// <summary>
        /// Linear scan; returns the first match, or null when no record has that version.
        /// </summary>
        public PKBrandDependencies GetPKBrandDependencies(int PKVersion)
        {
            PKBrandDependencies oList = null;
            foreach (PKBrandDependencies oPK in this)
            {
                if (oPK.PKVersion == PKVersion)
                {
                    oList = oPK;
                    break;
                }
            }
            return oList;
        }

        /// <summary>
        /// Replaces the destination's contents with the same record objects, not copies, so a brand
        /// later added through either list appears in both. A null or same-list destination is
        /// ignored, since clearing the list itself would empty it before the copy.
        /// </summary>
        public void CopyTo(PKBrandDependenciesList destinationList)
        {
            if (destinationList == null || destinationList == this)
            {
                return;
            }
            destinationList.Clear();
            foreach (PKBrandDependencies oPKDep in this)
            {
                destinationList.Add(oPKDep);
            }
        }

        public bool Contains(int pkVersion)
        {
            foreach (PKBrandDependencies o in this)
            {
                if (o.PKVersion == pkVersion)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Overload of Remove that deletes every record with the given version and reports whether
        /// any existed.
        /// </summary>
        public bool Remove(int pkVersion)
        {
            bool bFound = false;
            // Matches are gathered first because removing from a List during its own foreach
            // throws InvalidOperationException.
            PKBrandDependenciesList listToRemove = new PKBrandDependenciesList();
            foreach (PKBrandDependencies o in this)
            {
                if (o.PKVersion == pkVersion)
                {
                    bFound = true;
                    listToRemove.Add(o);
                }
            }

            foreach (PKBrandDependencies o in listToRemove)
            {
                // o is a PKBrandDependencies, so this binds to List<T>.Remove(T) rather than
                // recursing into Remove(int).
                this.Remove(o);
            }

            return bFound;
        }

        public void AddBrands(int pkVersion, List<int> brandIDs)
        {
            foreach (int i in brandIDs)
            {
                AddBrand(pkVersion, i);
            }
        }

        public void AddBrand(int pkVersion, int brandID)
        {
            PKBrandDependencies o = null;
            foreach (PKBrandDependencies curDependency in this)
            {
                if (curDependency.PKVersion == pkVersion)
                {
                    o = curDependency;
                    break;
                }
            }

            // Example: with no record for version 7, AddBrand(7, 3) adds a record holding [3]. A
            // second AddBrand(7, 3) finds it and leaves it as is, and AddBrand(7, 4) makes it [3,
            // 4].
            if (o == null)
            {
                o = new PKBrandDependencies(pkVersion);
                o.Brands.Add(brandID);

                this.Add(o);
            }
            else
            {
                if (!o.Brands.Contains(brandID))
                {
                    o.Brands.Add(brandID);
                }
            }
        }

        public void AddPKBrandDependenciesList(PKBrandDependenciesList dependencyToAdd)
        {
            if (dependencyToAdd == null)
            {
                throw new ArgumentNullException("dependencyToAdd");

            }

            foreach (PKBrandDependencies o1 in dependencyToAdd)
            {
                PKBrandDependencies o = this.GetPKBrandDependencies(o1.PKVersion);
                if (o == null)
                {
                    // New records carry only the version and the brands copied below; PKVersionID
                    // stays Guid.Empty.
                    o = new PKBrandDependencies(o1.PKVersion);
                    this.Add(o);
                }

                foreach (int i in o1.Brands)
                {
                    if (!o.Brands.Contains(i))
                    {
                        o.Brands.Add(i);
                    }
                }
            }
        }

        public string GetSerialization()
        {
            StringBuilder sw = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true; // write XML w/o preceding <?xml version="1.0" encoding="utf-8" ?> tag

            System.Xml.XmlWriter writer = XmlWriter.Create(sw, xmlWriterSettings);
            writer.WriteStartElement("PKBrandDependenciesList");

            foreach (PKBrandDependencies o in this)
            {
                writer.WriteRaw(o.GetSerialization());
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sw.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            XmlElement el = doc.DocumentElement;
            // Records are appended after existing ones, so a version already in the list can end
            // up twice; the 0 passed to the constructor is overwritten by LoadSerialization.
            foreach (XmlNode oNode in el.SelectNodes("PKBrandDependencies"))
            {
                PKBrandDependencies o = new PKBrandDependencies(0);
                o.LoadSerialization(oNode);
                this.Add(o);
            }
        }
    }
}

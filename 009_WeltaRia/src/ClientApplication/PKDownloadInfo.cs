// PKDownloadInfo(List) and PKBrandedVersionInfo(List), used by Form1.NewQuote and Form1.PKDownload: the missing product
// knowledge (PK) check before a quote opens or is copied.
using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia.ClientApplication
{
    /// <summary>One PK version to download, for the brands given.</summary>
    public class PKDownloadInfo
    {
        public int PKNumber { get; set; }
        public Guid ConfiguratorID { get; set; }
        /// <summary>Empty until resolved from the server (FillPKVersionData).</summary>
        public Guid VersionID { get; set; }
        public bool IsDependency { get; set; }
        public List<int> Brands { get; set; }
    }

    public class PKDownloadInfoList : List<PKDownloadInfo>
    {
        /// <summary>The resolved version IDs, each once.</summary>
        public List<Guid> GetVersions()
        {
            return this.Where(d => d.VersionID != Guid.Empty).Select(d => d.VersionID).Distinct().ToList();
        }

        /// <summary>Keeps one entry per configurator and PK number; the brands of the others are added to it, and it is
        /// a dependency only if all of them were.</summary>
        public void RemoveDuplicates()
        {
            for (int i = 0; i < Count; i++)
            {
                for (int j = Count - 1; j > i; j--)
                {
                    if (this[j].ConfiguratorID == this[i].ConfiguratorID && this[j].PKNumber == this[i].PKNumber)
                    {
                        if (this[j].Brands != null)
                        {
                            if (this[i].Brands == null)
                                this[i].Brands = new List<int>();
                            foreach (int brand in this[j].Brands)
                                if (!this[i].Brands.Contains(brand))
                                    this[i].Brands.Add(brand);
                        }
                        this[i].IsDependency = this[i].IsDependency && this[j].IsDependency;
                        if (this[i].VersionID == Guid.Empty)
                            this[i].VersionID = this[j].VersionID;
                        RemoveAt(j);
                    }
                }
            }
        }

        /// <summary>Orders the entries by PK number.</summary>
        public void SortMe()
        {
            Sort((a, b) => a.PKNumber.CompareTo(b.PKNumber));
        }
    }

    /// <summary>A configurator's PK version that a quote uses, with the brands it is used for.</summary>
    public class PKBrandedVersionInfo
    {
        public Guid ConfiguratorID { get; set; }
        public Guid VersionID { get; set; }
        public int PKVersion { get; set; }
        public List<int> Brands { get; set; } = new List<int>();
    }

    public class PKBrandedVersionInfoList : List<PKBrandedVersionInfo>
    {
        /// <summary>Holds each configurator version once per brand (Form1.PKDownload: "once per brand, plus a brand-0 entry").</summary>
        public void Add(Guid configuratorID, Guid versionID, int pkVersion, int brandID)
        {
            if (Exists(i => i.ConfiguratorID == configuratorID && i.VersionID == versionID && i.PKVersion == pkVersion && i.Brands.Contains(brandID)))
                return;
            Add(new PKBrandedVersionInfo { ConfiguratorID = configuratorID, VersionID = versionID, PKVersion = pkVersion, Brands = new List<int> { brandID } });
        }
    }
}

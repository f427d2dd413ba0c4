// PreferenceGroupList (used by 005's PreferenceGroupHelper and clsApplicationObject, 016, 092, 132, 176): the
// preference groups of a configurator's preferences XML (<Groups><Group name=".." backend=".." brandid=".."
// security=".."><Headers>..</Headers></Group></Groups>).
using System;
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class PreferenceGroupList : List<PreferenceGroup>
    {
        /// <summary>Returns true to leave out a group: (its security permission, its brand, the caller's state).</summary>
        public delegate bool FilterGroup(string securityPermission, int brandID, object state);

        /// <summary>Adds the groups under groupsNode that filter keeps (no filter keeps all), each with its headers.</summary>
        public void LoadXML(XmlNode groupsNode, Guid filterClientID, object filterState, FilterGroup filter, Guid setClientID, bool setUseProductGroupDates)
        {
            foreach (XmlNode groupNode in groupsNode.SelectNodes("Group"))
            {
                PreferenceGroup group = new PreferenceGroup
                {
                    GroupName = clsPrefHeaderList.Attribute(groupNode, "name"),
                    BackendName = clsPrefHeaderList.Attribute(groupNode, "backend"),
                    Security = clsPrefHeaderList.Attribute(groupNode, "security")
                };
                int brandID;
                if (int.TryParse(clsPrefHeaderList.Attribute(groupNode, "brandid"), out brandID))
                    group.BrandID = brandID;
                if (filter != null && filter(group.Security, group.BrandID, filterState))
                    continue;
                XmlNode headersNode = groupNode.SelectSingleNode("Headers");
                if (headersNode != null)
                    group.Headers.LoadXML(headersNode, filterClientID, setClientID, setUseProductGroupDates);
                Add(group);
            }
        }

        /// <summary>The groups as XML (their public properties and headers), as a serialized configurator takes them.</summary>
        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }

        /// <summary>Replaces the groups with those GetSerialization wrote.</summary>
        public void LoadSerialization(string xml)
        {
            Clear();
            PreferenceGroupList loaded = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<PreferenceGroupList>(xml);
            if (loaded != null)
                AddRange(loaded);
        }
    }
}

/*
 * Turns a preferences XML string into a PreferenceGroupList, either as bare group attributes or as
 * full groups filtered by brand and security. LoadGroups takes the XML from a configurator,
 * fetches the client's security XML when the config allows it, and passes both to
 * LoadAllDataFromXml. That method hands FilterPreferenceGroup to PreferenceGroupList.LoadXML as a
 * callback, packing the user, client security XML and allowed brands into one object array. The
 * order of that array must match the indices that FilterPreferenceGroup casts.
 */
using System.Collections.Generic;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;

namespace ZALDETIA.ApplicationObject
{
	/// <summary>
	/// object with methods to load preference group objects
	/// </summary>
	public static class PreferenceGroupHelper {
		/// <summary>Returns the group level data contained in the preferences xml</summary>
		/// <returns>Collection of PreferenceGroup objects</returns>
		public static PreferenceGroupList LoadGroupLevelDataFromXml(string PreferencesXml)
		{
			// Null or empty XML gives an empty list; non-empty XML that is not well formed makes
			// LoadXml throw.
			PreferenceGroupList result = new PreferenceGroupList();

			if (!string.IsNullOrEmpty(PreferencesXml)) {
				var preferencesXMLDoc = new XmlDocument();
				preferencesXMLDoc.LoadXml(PreferencesXml);

				if (preferencesXMLDoc.DocumentElement != null) {
					// get the Group elements
					var groupsNode = preferencesXMLDoc.DocumentElement.SelectNodes("Groups/Group");

					// Each Group element under Groups beneath the root becomes one entry; a
					// missing security, name or backend attribute becomes an empty string.
					foreach (XmlNode node in groupsNode) {
						PreferenceGroup group = new PreferenceGroup();
						var securityAttribute = node.Attributes.GetNamedItem("security");
						group.Security = securityAttribute != null ? securityAttribute.Value : string.Empty;
						var nameAttribute = node.Attributes.GetNamedItem("name");
						group.GroupName = nameAttribute != null ? nameAttribute.Value : string.Empty;
						var backendAttribute = node.Attributes.GetNamedItem("backend");
						group.BackendName = backendAttribute != null ? backendAttribute.Value : string.Empty;
						var brandAttribute = node.Attributes.GetNamedItem("brandid");
						// A missing or non-integer brandid leaves BrandID at the value a new
						// PreferenceGroup starts with.
						if (brandAttribute != null && int.TryParse(brandAttribute.Value, out int brandId)) {
							group.BrandID = brandId;
						}

						result.Add(group);
					}
				}
			}

			return result;
		}

		/// <summary>Returns the all of the info for preferenece groups contained in the preferences xml</summary>
		/// <returns>Collection of PreferenceGroup objects</returns>
		public static PreferenceGroupList LoadAllDataFromXml(string PreferencesXml, System.Guid FilterClientID, clsUser User, string ClientSecurity, List<int> AllowedBrands, System.Guid SetClientID, bool SetUseProductGroupDates)
		{
			PreferenceGroupList result = new PreferenceGroupList();

			if (!string.IsNullOrEmpty(PreferencesXml)) {
				var preferencesXMLDoc = new XmlDocument();
				preferencesXMLDoc.LoadXml(PreferencesXml);

				if (preferencesXMLDoc.DocumentElement != null) {
					// get the Groups element
					var groupsNode = preferencesXMLDoc.DocumentElement.SelectSingleNode("Groups");

					// The array order (user, client security XML, allowed brands) must stay in
					// step with the casts at indices 0 to 2 in FilterPreferenceGroup.
					if (groupsNode != null)
						result.LoadXML(groupsNode, FilterClientID, new object[] {User, ClientSecurity, AllowedBrands}, FilterPreferenceGroup, SetClientID, SetUseProductGroupDates);
					else {
						// if a groupsNode doesn't exist, check if this is an old-style preference node
						var headersNode = preferencesXMLDoc.DocumentElement.SelectSingleNode("Headers");
						if (headersNode != null) {
							// Old-style XML with Headers directly under the root yields one group
							// built from a new PreferenceGroup, kept only when no brand list is
							// given or the list contains brand 0.
							if (AllowedBrands == null || AllowedBrands.Contains(0)) {
								PreferenceGroup oPreferenceGroup = new PreferenceGroup();
								oPreferenceGroup.Headers.LoadXML(headersNode, FilterClientID, SetClientID, SetUseProductGroupDates);
								result.Add(oPreferenceGroup);
							}
						}
					}
				}
			}

			return result;
		}

		/// <summary>
		/// Returns true when the group must be dropped. The brand check comes first: with allowed
		/// brands [1, 2], a group with BrandID 3 is dropped with no security check. An empty
		/// permission passes. Otherwise a present user must pass, and then non-empty client
		/// security XML must also pass.
		/// </summary>
		private static bool FilterPreferenceGroup(string SecurityPermission, int BrandID, object State)
		{
			object[] values = (object[]) State;
			clsUser user = (clsUser) values[0];
			string clientSecXml = (string) values[1];
			List<int> allowedBrands = (List<int>) values[2];

			bool filter = allowedBrands != null && !allowedBrands.Contains(BrandID);
			if (!filter && !string.IsNullOrEmpty(SecurityPermission)) {
				if (user != null && !user.ValidateSecurity(SecurityPermission))
					filter = true;
				else if (!string.IsNullOrEmpty(clientSecXml) && !UserSecurityParser.ValidateSecurity(clientSecXml, SecurityPermission))
					filter = true;
			}

			return filter;
		}

		public static PreferenceGroupList LoadGroups(clsApplicationObject AppObj, PreferenceTypes PrefType, System.Guid ClientID, System.Guid ParentClientID, clsUser oUser, List<int> Brands, bool UseProductGroupDates, bool LoadDataForClient)
		{
			// Reads from the first configurator; a null AppObj leaves it null.
			ConfiguratorStruct oConfigurator = AppObj != null ? AppObj.LocalDataAccess.GetAllConfigurators(false, true)[0] : null;
			string ClientSecurity = null;
			// Client security is looked up only when filtering is not limited to user security;
			// otherwise it stays null and FilterPreferenceGroup skips the client check. Normal
			// preferences use the parent client, Client preferences pass Guid.Empty as the parent,
			// and any other type leaves it null.
			if (AppObj != null && AppObj.AppConfig.OnlyFilterPreferenceGroupsByUserSecurity == false) {
				// get the client's security settings
				if (PrefType == PreferenceTypes.Normal)
					ClientSecurity = AppObj.DataAccess.GetClientSecurityXML(ParentClientID, ClientID);
				else if (PrefType == PreferenceTypes.Client)
					ClientSecurity = AppObj.DataAccess.GetClientSecurityXML(System.Guid.Empty, ClientID);
			}

			// LoadDataForClient decides whether ClientID filters the loaded data (Guid.Empty
			// otherwise), while ClientID is passed as SetClientID either way.
			return LoadAllDataFromXml(oConfigurator?.Preferences ?? string.Empty, LoadDataForClient ? ClientID : System.Guid.Empty, oUser, ClientSecurity, Brands, ClientID, UseProductGroupDates);
		}
	}
}

/*
 * Edits and merges permission sets that are stored as XML strings under a ZALDETIASecurity root.
 * Each XML string is parsed into a SecuritySettingsList of name/value pairs, changed in memory,
 * and written back out. The parser and the writer must therefore agree on the format: a plain
 * setting keeps its value in the element's first attribute, while the two configurator entries
 * carry their whole element markup as the value. Combined permissions overlay a user's own
 * settings on a group's, and GetUserSSLFromCombinedSSL reverses that overlay to recover what is
 * stored for the user alone.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.UserManagement
{
    internal class UserManagementBusinessLogic
    {
        /// <summary>
        /// Sets every permission named in settingsToAdd to "1" in the user's SecurityXML. Names the
        /// user lacks are added and existing ones are overwritten. Only the names in settingsToAdd
        /// are read, not their values, and the list is sorted before it is written back.
        /// </summary>
        public static void ActivatePermissionsForUser(UserDataMgt user, SecuritySettingsList settingsToAdd)
        {
            SecuritySettingsList userSecuritySettingsList = UserManagementBusinessLogic.GetSecuritySettingsListForUserSecurityXML(user.SecurityXML);
            foreach (SecuritySettings settingsToAdd1 in settingsToAdd)
            {
                SecuritySettings securitySettings = new SecuritySettings()
                {
                    SecurityName = settingsToAdd1.SecurityName,
                    Value = "1"
                };
                if (!userSecuritySettingsList.ContainsSettingWithName(settingsToAdd1.SecurityName))
                {
                    userSecuritySettingsList.Add(securitySettings);
                }
                else
                {
                    // UpdatePermissionValue changes only the first entry with this name.
                    UserManagementBusinessLogic.UpdatePermissionValue(userSecuritySettingsList, securitySettings);
                }
            }
            userSecuritySettingsList.Sort();
            user.SecurityXML = UserManagementBusinessLogic.GetUserSecurityXMLForSecuritySettingsList(userSecuritySettingsList);
        }

        /// <summary>
        /// Removes every user entry whose name matches any name in settingsToDeactivate, then sorts
        /// and rewrites the XML. Names the user does not have are simply skipped.
        /// </summary>
        public static void DeactivatePermissionsForUser(UserDataMgt user, SecuritySettingsList settingsToDeactivate)
        {
            SecuritySettingsList userSecuritySettingsList = UserManagementBusinessLogic.GetSecuritySettingsListForUserSecurityXML(user.SecurityXML);
            foreach (SecuritySettings settingsToDeactivate1 in settingsToDeactivate)
            {
                // Matches are collected here and removed after the scan, so
                // userSecuritySettingsList is not changed while it is being enumerated.
                SecuritySettingsList securitySettingsLists = new SecuritySettingsList();
                foreach (SecuritySettings settingsToDeactivate2 in userSecuritySettingsList)
                {
                    if (settingsToDeactivate1.SecurityName != settingsToDeactivate2.SecurityName)
                    {
                        continue;
                    }
                    securitySettingsLists.Add(settingsToDeactivate2);
                }
                foreach (SecuritySettings securitySetting in securitySettingsLists)
                {
                    userSecuritySettingsList.Remove(securitySetting);
                }
            }
            userSecuritySettingsList.Sort();
            user.SecurityXML = UserManagementBusinessLogic.GetUserSecurityXMLForSecuritySettingsList(userSecuritySettingsList);
        }

        /// <summary>
        /// Returns a new list that starts as copies of the group settings. Each user setting then
        /// overwrites the first group entry with the same name, or is appended as a copy if there
        /// is none, so user values win. Example: group {A=1, B=1} with user {B=0, C=1} gives {A=1,
        /// B=0, C=1}. Neither input list is modified.
        /// </summary>
        public static ZALDETIA.CommonLibrary.SecuritySettingsList GetCombinedSSL(ZALDETIA.CommonLibrary.SecuritySettingsList userSettings, ZALDETIA.CommonLibrary.SecuritySettingsList groupSettings)
        {
            ZALDETIA.CommonLibrary.SecuritySettingsList securitySettingsLists = new ZALDETIA.CommonLibrary.SecuritySettingsList();
            foreach (ZALDETIA.CommonLibrary.SecuritySettings groupSetting in groupSettings)
            {
                ZALDETIA.CommonLibrary.SecuritySettings securitySetting = new ZALDETIA.CommonLibrary.SecuritySettings()
                {
                    SecurityName = groupSetting.SecurityName,
                    Value = groupSetting.Value
                };
                securitySettingsLists.Add(securitySetting);
            }
            // The flag is reset for each user setting and becomes true once a group entry with
            // that name has been overwritten.
            bool flag = false;
            foreach (ZALDETIA.CommonLibrary.SecuritySettings userSetting in userSettings)
            {
                flag = false;
                foreach (ZALDETIA.CommonLibrary.SecuritySettings securitySettings1 in securitySettingsLists)
                {
                    if (securitySettings1.SecurityName != userSetting.SecurityName)
                    {
                        continue;
                    }
                    securitySettings1.Value = userSetting.Value;
                    flag = true;
                    break;
                }
                if (flag)
                {
                    continue;
                }
                ZALDETIA.CommonLibrary.SecuritySettings securitySetting1 = new ZALDETIA.CommonLibrary.SecuritySettings()
                {
                    SecurityName = userSetting.SecurityName,
                    Value = userSetting.Value
                };
                securitySettingsLists.Add(securitySetting1);
            }
            return securitySettingsLists;
        }

        /// <summary>
        /// Parses both strings, overlays the user settings on the group settings through
        /// GetCombinedSSL, and writes the result without sorting it.
        /// </summary>
        public static string GetCombinedXML(string userOnlyXML, string groupXML)
        {
            return UserManagementBusinessLogic.GetUserSecurityXMLForSecuritySettingsList(UserManagementBusinessLogic.GetCombinedSSL(UserManagementBusinessLogic.GetSecuritySettingsListForUserSecurityXML(userOnlyXML), UserManagementBusinessLogic.GetSecuritySettingsListForUserSecurityXML(groupXML)));
        }

        /// <summary>
        /// Turns each child node of the root into a setting named after that node. Malformed XML
        /// makes LoadXml throw an XmlException.
        /// </summary>
        public static ZALDETIA.CommonLibrary.SecuritySettingsList GetSecuritySettingsListForUserSecurityXML(string securityXML)
        {
            ZALDETIA.CommonLibrary.SecuritySettingsList securitySettingsLists = new ZALDETIA.CommonLibrary.SecuritySettingsList();
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(securityXML);
            foreach (XmlNode documentElement in xmlDocument.DocumentElement)
            {
                ZALDETIA.CommonLibrary.SecuritySettings securitySetting = new ZALDETIA.CommonLibrary.SecuritySettings()
                {
                    SecurityName = documentElement.Name
                };
                if (!UserManagementBusinessLogic.IsConfiguratorSecurity(documentElement.Name))
                {
                    // Only the first attribute is read, whatever its name. An empty value drops
                    // the entry, so a setting written as value="" disappears after a round trip.
                    if (string.IsNullOrEmpty(documentElement.Attributes[0].Value))
                    {
                        continue;
                    }
                    securitySetting.Value = documentElement.Attributes[0].Value;
                    securitySettingsLists.Add(securitySetting);
                }
                else
                {
                    // A configurator entry keeps its whole element markup, attributes and children
                    // included, as its Value, and the writer emits it back unchanged.
                    securitySetting.Value = documentElement.OuterXml;
                    securitySettingsLists.Add(securitySetting);
                }
            }
            return securitySettingsLists;
        }

        /// <summary>
        /// Writes one element per setting under a ZALDETIASecurity root, with the value in a "value"
        /// attribute; configurator entries are written out as their stored element XML.
        /// </summary>
        public static string GetUserSecurityXMLForSecuritySettingsList(ZALDETIA.CommonLibrary.SecuritySettingsList settings)
        {
            StringBuilder stringBuilder = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings());
            xmlWriter.WriteStartElement("ZALDETIASecurity");
            foreach (ZALDETIA.CommonLibrary.SecuritySettings setting in settings)
            {
                if (UserManagementBusinessLogic.IsConfiguratorSecurity(setting.SecurityName))
                {
                    // WriteRaw emits Value unescaped, so it must already be well-formed element
                    // markup, as the parser produces for configurator entries.
                    xmlWriter.WriteRaw(setting.Value);
                    continue;
                }
                // SecurityName becomes the element name, so it must be a valid XML name or the
                // writer throws.
                xmlWriter.WriteStartElement(setting.SecurityName, null);
                xmlWriter.WriteAttributeString("value", setting.Value);
                xmlWriter.WriteEndElement();
            }
            xmlWriter.WriteEndElement();
            // Flushing and closing push any buffered output into stringBuilder before it is read.
            xmlWriter.Flush();
            xmlWriter.Close();
            return stringBuilder.ToString();
        }

        /// <summary>
        /// Treats user.SecurityXML as combined XML and returns the user-only XML relative to
        /// group.SecurityXML. The user object is not changed.
        /// </summary>
        public static string GetUserXMLFromCombinedXML(UserDataMgt user, GroupData group)
        {
            return UserManagementBusinessLogic.GetUserSecurityXMLForSecuritySettingsList(UserManagementBusinessLogic.GetUserSSLFromCombinedSSL(UserManagementBusinessLogic.GetSecuritySettingsListForUserSecurityXML(user.SecurityXML), UserManagementBusinessLogic.GetSecuritySettingsListForUserSecurityXML(group.SecurityXML)));
        }

        /// <summary>
        /// Reverses GetCombinedSSL, starting from copies of the combined settings. Entries whose
        /// value equals the group's value for the same name are dropped. Each group setting with
        /// value "1" that is missing from the combined list, and is not a configurator entry, gets
        /// an explicit "0" so the group's grant is switched off for the user. Example: group {A=1,
        /// B=1, C=0} with combined {A=1, D=1} gives {D=1, B=0}.
        /// </summary>
        public static ZALDETIA.CommonLibrary.SecuritySettingsList GetUserSSLFromCombinedSSL(ZALDETIA.CommonLibrary.SecuritySettingsList combinedSettings, ZALDETIA.CommonLibrary.SecuritySettingsList groupSettings)
        {
            ZALDETIA.CommonLibrary.SecuritySettingsList securitySettingsLists = new ZALDETIA.CommonLibrary.SecuritySettingsList();
            foreach (ZALDETIA.CommonLibrary.SecuritySettings combinedSetting in combinedSettings)
            {
                ZALDETIA.CommonLibrary.SecuritySettings securitySetting = new ZALDETIA.CommonLibrary.SecuritySettings()
                {
                    SecurityName = combinedSetting.SecurityName,
                    Value = combinedSetting.Value
                };
                securitySettingsLists.Add(securitySetting);
            }
            ZALDETIA.CommonLibrary.SecuritySettingsList securitySettingsLists1 = new ZALDETIA.CommonLibrary.SecuritySettingsList();
            ZALDETIA.CommonLibrary.SecuritySettingsList securitySettingsLists2 = new ZALDETIA.CommonLibrary.SecuritySettingsList();
            foreach (ZALDETIA.CommonLibrary.SecuritySettings groupSetting in groupSettings)
            {
                // The flag records that the group name exists in the combined list; only the first
                // entry with that name is compared.
                bool flag = false;
                foreach (ZALDETIA.CommonLibrary.SecuritySettings securitySettings in securitySettingsLists)
                {
                    if (groupSetting.SecurityName != securitySettings.SecurityName)
                    {
                        continue;
                    }
                    flag = true;
                    if (groupSetting.Value == securitySettings.Value)
                    {
                        securitySettingsLists2.Add(securitySettings);
                        break;
                    }
                    else
                    {
                        break;
                    }
                }
                // The setting is skipped if its name was found, if the group value is anything
                // other than "1", or if it is a configurator entry.
                if (flag || !(groupSetting.Value == "1") || UserManagementBusinessLogic.IsConfiguratorSecurity(groupSetting.SecurityName))
                {
                    continue;
                }
                ZALDETIA.CommonLibrary.SecuritySettings securitySetting1 = new ZALDETIA.CommonLibrary.SecuritySettings()
                {
                    SecurityName = groupSetting.SecurityName,
                    Value = "0"
                };
                securitySettingsLists1.Add(securitySetting1);
            }
            foreach (ZALDETIA.CommonLibrary.SecuritySettings securitySetting2 in securitySettingsLists1)
            {
                securitySettingsLists.Add(securitySetting2);
            }
            // Removal runs after the additions, and the items removed are the same objects that
            // were taken from securitySettingsLists.
            foreach (ZALDETIA.CommonLibrary.SecuritySettings securitySettings1 in securitySettingsLists2)
            {
                securitySettingsLists.Remove(securitySettings1);
            }
            return securitySettingsLists;
        }

        /// <summary>
        /// Only these two exact, case-sensitive names count as configurator entries, whose Value
        /// holds element markup rather than a flag.
        /// </summary>
        public static bool IsConfiguratorSecurity(string settingName)
        {
            if (settingName != "Configurators" && settingName != "ConfiguratorNameValues")
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Copies the group's name and ID onto the user; SecurityXML is not touched.
        /// </summary>
        public static void AssignGroupToUser(UserDataMgt user, GroupData group)
        {
            user.GroupName = group.groupName;
            user.GroupID = group.GroupID;
        }

        /// <summary>
        /// Fetches the user again by UserID and returns the first result. The cast requires
        /// GetUserInfo to return a List&lt;UserDataMgt&gt;, and an empty list makes the [0] index
        /// throw ArgumentOutOfRangeException.
        /// </summary>
        public static UserDataMgt LoadUser(IUserManagementDataAccess connection, UserDataMgt user)
        {
            return ((List<UserDataMgt>)connection.GetUserInfo(user.UserID))[0];
        }

        /// <summary>
        /// Changes the value of the first setting with the same name and then stops; if no name
        /// matches, nothing changes.
        /// </summary>
        public static void UpdatePermissionValue(ZALDETIA.CommonLibrary.SecuritySettingsList settings, ZALDETIA.CommonLibrary.SecuritySettings newValue)
        {
            foreach (ZALDETIA.CommonLibrary.SecuritySettings setting in settings)
            {
                if (setting.SecurityName != newValue.SecurityName)
                {
                    continue;
                }
                setting.Value = newValue.Value;
                break;
            }
        }

        /// <summary>
        /// Resets the user to an empty ZALDETIASecurity root, which the parser reads as an empty
        /// list.
        /// </summary>
        public static void ClearUserSecurityXML(UserDataMgt user)
        {
            user.SecurityXML = "<ZALDETIASecurity />";
        }
    }
}

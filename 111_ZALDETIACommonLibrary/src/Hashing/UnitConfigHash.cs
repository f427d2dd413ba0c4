/*
 * Rewrites the GUID identifiers in a unit-configuration XML document so they line up, by position,
 * with a tree of line-item IDs taken from a line-item master. It also defines small model classes
 * that each serialize to a fixed-order XML fragment. Every FixUnitConfig overload reaches the
 * XmlDocument version. That version skips EDI documents and documents whose IDs already match,
 * stamps the root ID, rewrites each window group recursively, then the root windowsets and
 * additional lines. Two GuidToGuidList tables made per call carry old-to-new mappings from the
 * group walk to the root windowsets, so that order matters.
 */
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Hashing
{
	public class UnitConfigHash
	{
		/// <summary>
		/// Read-only; nothing in this class assigns m_iCurrentVersion after its initializer, so it
		/// reads as 1.
		/// </summary>
		public static int CurrentVersion { get { return m_iCurrentVersion; } }
		private static int m_iCurrentVersion = 1;

        /// <summary>
        /// PO functionality is off here, which makes GetLinesFromMaster keep canceled lines as well
        /// as active ones.
        /// </summary>
        public static string FixUnitConfig(clsLineItemMaster lineItemMaster, string unitConfiguration, ref string ErrorMessage, out bool WasFixed)
        {
            return FixUnitConfig(lineItemMaster, unitConfiguration, ref ErrorMessage, out WasFixed, false);
        }

        /// <summary>
        /// Passes LoadForCanceledLines false, so canceled lines are dropped only when
        /// bEnablePOFunctionality is true; the retry in the next overload may still bring them
        /// back.
        /// </summary>
        public static string FixUnitConfig(clsLineItemMaster lineItemMaster, string unitConfiguration, ref string ErrorMessage, out bool WasFixed, bool bEnablePOFunctionality)
        {
            return FixUnitConfig(lineItemMaster, unitConfiguration, ref ErrorMessage, out WasFixed, bEnablePOFunctionality, false);
        }

        /// <summary>
        /// Builds the line-item ID tree from the master and hands it to the string overload. The
        /// return flag comes from the master's ReturnLIM, and a return skips renumbering of the
        /// root additional lines.
        /// </summary>
        public static string FixUnitConfig(clsLineItemMaster lineItemMaster, string unitConfiguration, ref string ErrorMessage, out bool WasFixed, bool bEnablePOFunctionality, bool LoadForCanceledLines)
        {
            LineItemIDList lineItemIDs = GetLinesFromMaster(lineItemMaster, bEnablePOFunctionality, LoadForCanceledLines);
            // When the filter removed every line (for example PO functionality on and every
            // top-level line canceled), a second pass with LoadForCanceledLines true includes
            // canceled lines so the document still has IDs to map to. There is no retry when
            // canceled lines were already requested, since the result would be the same.
            if (lineItemIDs.Count == 0 && !LoadForCanceledLines)
            {
                //One more try to get lineitems from the master -- load unit config for lines whose
                //srv status = 1 but po status = 3
                lineItemIDs = GetLinesFromMaster(lineItemMaster, bEnablePOFunctionality, true);
            }
            return FixUnitConfig(lineItemIDs, unitConfiguration, ref ErrorMessage, out WasFixed,
                lineItemMaster.ReturnLIM == ReturnLIMTypes.Return);
        }

        /// <summary>
        /// Returns one LineItemID per qualifying top-level line, each carrying its descendants, in
        /// the master's LineItems order. That order is what the XmlDocument overload pairs
        /// positionally with window groups and additional lines, so reordering it changes which XML
        /// node gets which ID.
        /// </summary>
        public static LineItemIDList GetLinesFromMaster(clsLineItemMaster lineItemMaster, bool bEnablePOFunctionality, bool LoadForCanceledLines)
        {
            LineItemIDList lineItemIDs = new LineItemIDList();
            foreach (clsLineItem lineItem in lineItemMaster.LineItems)
            {
                // ValueAdd, ServiceOrder, ChargeLine and NonConfigPart lines are excluded. A
                // canceled line passes when PO functionality is off or canceled lines are
                // requested. With PO on and LoadForCanceledLines false, only lines whose Canceled
                // equals CanceledStatus.False qualify.
                if (lineItem.ConfiguratorType != ConfiguratorTypes.ValueAdd && lineItem.ConfiguratorType != ConfiguratorTypes.ServiceOrder &&
                    lineItem.ConfiguratorType != ConfiguratorTypes.ChargeLine
                    && ((!bEnablePOFunctionality || lineItem.Canceled == CanceledStatus.False) 
                    || LoadForCanceledLines) && (lineItem.ConfiguratorType != ConfiguratorTypes.NonConfigPart))
                {
                    LineItemID lineItemID = new LineItemID();
                    lineItemID.ParentLineItemID = lineItem.LineItemID;
                    // Children are filtered by AddChildren with a looser rule than top-level
                    // lines: only ValueAdd is excluded there by type.
                    AddChildren(lineItemID, lineItem, bEnablePOFunctionality, LoadForCanceledLines);
                    lineItemIDs.Add(lineItemID);
                }
            }
            return lineItemIDs;
        }


        /// <summary>
        /// Treated as not a return, so the root additional lines are renumbered.
        /// </summary>
        public static string FixUnitConfig(LineItemIDList lineItemIDs, string unitConfiguration, ref string ErrorMessage, out bool WasFixed)
		{
			return FixUnitConfig(lineItemIDs, unitConfiguration, ref ErrorMessage, out WasFixed, false);
		}

        /// <summary>
        /// XmlDocument variant of the non-return overload; the document passed in is edited in
        /// place and also returned.
        /// </summary>
        public static XmlDocument FixUnitConfig(LineItemIDList lineItemIDs, XmlDocument unitConfiguration,
            ref string ErrorMessage, out bool WasFixed)
        {
            return FixUnitConfig(lineItemIDs, unitConfiguration, ref ErrorMessage, out WasFixed, false);
        }

		/// <summary>
		/// Parses the text, rewrites it, and serializes it back. The result is an empty string when
		/// the worker returns null after a critical error. LoadXml runs outside the worker's try,
		/// so malformed or empty text throws straight to the caller.
		/// </summary>
		public static string FixUnitConfig(LineItemIDList lineItemIDs, string unitConfiguration, ref string ErrorMessage, out bool WasFixed, bool isReturn)
		{
			XmlDocument oXMLDoc = new XmlDocument();
			oXMLDoc.LoadXml(unitConfiguration);

			oXMLDoc = FixUnitConfig(lineItemIDs, oXMLDoc, ref ErrorMessage, out WasFixed, isReturn);
			if(oXMLDoc == null)
				return String.Empty;
			return oXMLDoc.OuterXml;
		}

        /// <summary>
        /// Core worker that mutates the given document in place. It returns that document, or null
        /// after a critical error. WasFixed becomes true as soon as the document is found not to
        /// match, even if a later step stops with a warning or fails.
        /// </summary>
        public static XmlDocument FixUnitConfig(LineItemIDList lineItemIDs, XmlDocument unitConfiguration,
            ref string ErrorMessage, out bool WasFixed, bool isReturn)
		{
			XmlAttribute oAtt;
			XmlNode oXMLNode;

			// Old-to-new GUID maps for windows and windowsets, shared by every window group in
			// this call, so an ID appearing in several groups or nesting levels gets one
			// replacement.
			GuidToGuidList alWindows = null;
			GuidToGuidList alWindowSets = null;

			WasFixed = false;

            // a NULL input value means that there is no unit config, so also return null
            if (unitConfiguration == null)
                return null;

            // Documents with an edivalue element directly under the root are returned untouched
            // with WasFixed false. This check sits before the try and is not covered by its catch.
            if (unitConfiguration.DocumentElement.SelectSingleNode("edivalue") != null)
                return unitConfiguration;

            // Try to verify that this is really xml
            try
            {
                oXMLNode = unitConfiguration.DocumentElement;
                // The comparison runs inside the try, so an exception while comparing, such as a
                // group without an id node, ends in the critical-error path.
                if (UnitConfigIsAlreadyFixed(oXMLNode, lineItemIDs) == true)
                    return unitConfiguration;

                WasFixed = true;

                alWindows = new GuidToGuidList();
                alWindowSets = new GuidToGuidList();

                // iID is the cursor into lineItemIDs. The root ID, each top-level window group and
                // each root additional line advance it by one. iID staying 0 after the next block
                // means the root had no ID node.
                int iID = 0;

                XmlNode unitConfigIdNode = oXMLNode.SelectSingleNode("ID");
                if (unitConfigIdNode != null)
                {
                    // With an ID node the first line's ParentLineItemID becomes the root ID; with
                    // no lines a fresh random GUID is used. UnitConfigIsAlreadyFixed reports false
                    // whenever an ID node meets an empty list, so such a document is rewritten
                    // with a new random ID on every call.
                    if (lineItemIDs.Count > 0)
                    {
                        var lineItemID = ((LineItemID)lineItemIDs[iID]).ParentLineItemID;
                        unitConfigIdNode.InnerText = lineItemID.ToString();
                    }
                    else
                    {
                        var lineItemID = Guid.NewGuid();
                        unitConfigIdNode.InnerText = lineItemID.ToString();
                    }
                    ++iID;
                }

                XmlNode oWindowGroups = oXMLNode.SelectSingleNode("windowgroupings");
                if (oWindowGroups != null)
                {
                    // No root ID: window groups pair with top-level lines by position. Groups past
                    // the end of the list are left as they are but still advance iID. For example,
                    // 2 lines and 3 groups leave iID at 3.
                    if (iID == 0)
                    {
                        foreach (XmlNode oWindowGroup in oWindowGroups.ChildNodes)
                        {
                            if (lineItemIDs.Count > iID)
                                ModifyWindowGroupingsXML(oWindowGroup, (LineItemID)lineItemIDs[iID], alWindows, alWindowSets);
                            ++iID;
                        }
                    }
                    else
                    {
                        // Root ID present: the groups are the children of the first line, paired
                        // by index with its ChildIDs. The first group without a matching child
                        // sets a warning and stops the loop. Groups already handled keep their new
                        // IDs and processing continues with the windowsets, so the caller gets a
                        // partly rewritten document plus the warning.
                        int iChild = 0;
                        foreach (XmlNode oWindowGroup in oWindowGroups.ChildNodes)
                        {
                            LineItemID lid = null;
                            LineItemID child = null;
                            if (lineItemIDs.Count > 0)
                            {
                                lid = ((LineItemID)lineItemIDs[0]);
                                if (lid.ChildIDs.Count > iChild)
                                    child = (LineItemID)lid.ChildIDs[iChild];
                            }
                            if (lid != null && child != null)
                                ModifyWindowGroupingsXML(oWindowGroup, child, alWindows, alWindowSets);
                            else
                            {
                                ErrorMessage = "WARNING - This line item appears to be missing required information. Try editing an attribute and resubmitting.";
                                break;
                            }

                            ++iChild;
                        }
                    }
                }

                // Root-level windowsets create no mappings of their own; they look up the ones
                // recorded during the group walk, which is why this block must come after it. An
                // ID that no group contained gets the Guid.Empty result of GetNewGuid.
                XmlNode oWindowSets = oXMLNode.SelectSingleNode("windowsets");

                if (oWindowSets != null)
                {
                    foreach (XmlNode oWindowSet in oWindowSets.ChildNodes)
                    {
                        // Attributes[0] takes the first attribute whatever its name, so the id
                        // value has to be the first attribute. A missing id node or non-GUID text
                        // throws into the catch.
                        oAtt = oWindowSet.SelectSingleNode("id").Attributes[0];
                        var oldID = new Guid(oAtt.Value);
                        oAtt.Value = alWindowSets.GetNewGuid(oldID).ToString();

                        // The x-offset reference is rewritten only when it is non-empty and has a
                        // mapping; otherwise the old value stays.
                        XmlNode oXoffsetNode = oWindowSet.SelectSingleNode("xoffsetrefid");
                        if (oXoffsetNode != null)
                        {
                            oAtt = oXoffsetNode.Attributes[0];

                            Guid GID1 = new Guid(oAtt.Value);
                            if (GID1 != Guid.Empty)
                            {
                                Guid newGuid2 = alWindowSets.GetNewGuid(GID1);
                                if (newGuid2 != Guid.Empty)
                                    oAtt.Value = newGuid2.ToString();
                            }
                        }

                        // windows in the windowset
                        foreach (XmlNode oWindow in oWindowSet.SelectSingleNode("windows").ChildNodes)
                        {
                            // Windows inside root windowsets likewise reuse the window mappings
                            // from the group walk. A root windowset without a windows element
                            // gives a null node, and the loop throws into the catch.
                            oAtt = oWindow.SelectSingleNode("id").Attributes[0];
                            var oldGuid = new Guid(oAtt.Value);
                            oAtt.Value = alWindows.GetNewGuid(oldGuid).ToString();
                        }
                    }
                }

                // Returns skip this block, so their root additional lines keep their existing IDs.
                if (isReturn == false)
                {
                    XmlNode additionallinesNode = oXMLNode.SelectSingleNode("additionallines");
                    if (additionallinesNode != null)
                    {
                        // The entries of lineItemIDs from iID onward must cover every additional
                        // line. Example: 3 lines and a root ID node give iID 1, so 2 additional
                        // lines fit (2 + 1 = 3) and take the IDs of the second and third lines.
                        // Three additional lines would make 4 > 3 and throw, which the catch turns
                        // into the critical error.
                        if ((additionallinesNode.ChildNodes.Count + iID) > lineItemIDs.Count)
                            throw new Exception(
                                "UnitConfig / LineItem mismatch.  More lineitems exist in the UnitConfig than were previously saved to the database");
                        foreach (XmlNode lineItemNode in additionallinesNode.ChildNodes)
                        {
                            var oAtt1 = lineItemNode.Attributes[0];
                            var lineItemID = ((LineItemID)lineItemIDs[iID]).ParentLineItemID;
                            oAtt1.Value = lineItemID.ToString();
                            ++iID;
                        }
                    }
                }
            }
            catch 
            {
                // Any exception in the block ends here: bad GUID text, a missing node, a bad
                // index, or the mismatch thrown above. ErrorMessage is replaced and null is
                // returned. A caller that passed an XmlDocument still holds the edits made up to
                // the failure point.
                ErrorMessage = "ERROR - This line item has a critical error and must be removed from the quote.";
                unitConfiguration = null;
            }   

            return unitConfiguration;
        }

		/// <summary>
		/// Applies the same pairing rules as the rewrite without changing anything. It is true only
		/// when the root ID and every compared group ID already equal the expected line IDs,
		/// case-insensitively. A root with neither an ID node nor windowgroupings counts as already
		/// matching.
		/// </summary>
		private static bool UnitConfigIsAlreadyFixed(XmlNode oRootNode, LineItemIDList lineItemIDs)
		{
			int iID = 0;

			// window groupings
			XmlNode unitConfigIdNode = oRootNode.SelectSingleNode("ID");
			// An ID node with no lines, or one whose text differs from the first line's ID, means
			// the document must be rewritten.
			if(unitConfigIdNode != null)
			{
                if (lineItemIDs.Count > 0)
                {
                    var lineItemID = ((LineItemID)lineItemIDs[0]).ParentLineItemID;
                    if (lineItemID.ToString().ToUpper() != unitConfigIdNode.InnerText.ToUpper())
                        return false;
                }
                else
                    return false;

				++iID;
			}
			XmlNode oWindowGroupsNode = oRootNode.SelectSingleNode("windowgroupings");
			if(oWindowGroupsNode != null)
			{
				// No root ID: groups are compared to top-level lines by position. Groups beyond
				// the end of the list are not checked, matching the rewrite, which also leaves
				// them alone.
				if(iID == 0)
				{
					foreach(XmlNode oWindowGroupNode in oWindowGroupsNode.ChildNodes)
					{
						if(lineItemIDs.Count > iID)
							if(!UnitConfigWindowGroupIsAlreadyFixed(oWindowGroupNode, (LineItemID)lineItemIDs[iID]))
								return false;

						++iID;
					}
				}
				else
				{
					// If the root note is already fixed, all of the children are also fixed
					iID = 0;
					// With a root ID the groups are compared against the first line's children by
					// index. A group with no matching child, or no lines at all, means not yet
					// matching.
					LineItemID rootLineItem = null;
					if(lineItemIDs.Count > 0)
					{
						rootLineItem = (LineItemID)lineItemIDs[0];
						foreach(XmlNode oWindowGroupNode in oWindowGroupsNode.ChildNodes)
						{
							LineItemID currLineItem = null;
							if(rootLineItem.ChildIDs.Count > iID)
								currLineItem = (LineItemID)rootLineItem.ChildIDs[iID];
							if(currLineItem != null)
							{
								if(!UnitConfigWindowGroupIsAlreadyFixed(oWindowGroupNode, currLineItem))
									return false;
							}
							else
								return false;
							++iID;
						}
					}
					else
						return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Recursively checks one group and its nested Children against a line and its ChildIDs by
		/// index. ToUpper on both sides makes the GUID text comparison case-insensitive, since
		/// Guid.ToString yields lowercase while stored text may be uppercase.
		/// </summary>
		private static bool UnitConfigWindowGroupIsAlreadyFixed(XmlNode WindowGroup, LineItemID LineItem)
		{
			if(WindowGroup.SelectSingleNode("id").Attributes[0].Value.ToUpper() != LineItem.ParentLineItemID.ToString().ToUpper())
				return false;

			XmlNode Children = WindowGroup.SelectSingleNode("Children");
			if(Children != null)
			{
				int iCount = 0;
				foreach(XmlNode Child in Children.ChildNodes)
				{
					// Nested groups are paired with ChildIDs by position, so the line needs at
					// least as many children as the XML has nested groups.
					if(!UnitConfigWindowGroupIsAlreadyFixed(Child, (LineItemID)LineItem.ChildIDs[iCount]))
						return false;
					++iCount;
				}
			}

			return true;
		}

		/// <summary>
		/// Counts windows across all window groups. Null or empty text gives 0; otherwise every
		/// top-level group's windows list is counted. Malformed XML makes LoadXml throw to the
		/// caller.
		/// </summary>
		public static int WindowCount(string unitConfig)
		{
			int iCount = 0;
			if(unitConfig != null && unitConfig.Length > 0)
			{
				XmlDocument oXMLDoc = new XmlDocument();
				oXMLDoc.LoadXml(unitConfig);
				// Guid.Empty makes GetIDsForLine accept every group instead of filtering on one
				// line's group.
				iCount = GetWindowsForLine(oXMLDoc, Guid.Empty).Count;
			}
			return iCount;
		}

		/// <summary>
		/// This will walk the window grouping XML and create new GUID's for all of the
		/// objects that need a GUID in the XML (WindowGroups, WindowSets, and Windows)
		/// </summary>
		/// <param name="windowgroup">The windowgroupings XML node</param>
        /// <param name="oLineItemID"></param>
		/// <param name="alWindows"></param>
		/// <param name="alWindowSets"></param>
		private static void ModifyWindowGroupingsXML(XmlNode windowgroup, LineItemID oLineItemID,
            GuidToGuidList alWindows, GuidToGuidList alWindowSets)
		{
			// windowgroup id
			XmlAttribute oAtt = windowgroup.SelectSingleNode("id").Attributes[0];
            // The group's id becomes the line's own ID. Windowsets and windows get fresh random
            // GUIDs unless the shared table already maps the old one, so an old ID repeated across
            // groups or nesting levels ends up with a single new ID.
            oAtt.Value = oLineItemID.ParentLineItemID.ToString();

			// windowset ids
			foreach(XmlNode oWindowSet in windowgroup.SelectSingleNode("windowsets").ChildNodes)
			{
				oAtt = oWindowSet.SelectSingleNode("id").Attributes[0];
				var oldGuid = new Guid(oAtt.Value);
				// A Guid.Empty lookup result means no mapping yet. A new GUID is created and
				// recorded so later groups and the root windowsets reuse it.
				var newGuid = alWindowSets.GetNewGuid(oldGuid);
				if(newGuid == Guid.Empty)
				{
					newGuid = Guid.NewGuid();

					alWindowSets.AddEntry(newGuid, oldGuid);
				}

				oAtt.Value = newGuid.ToString();
			}
			// window ids
			foreach(XmlNode oWindow in windowgroup.SelectSingleNode("windows").ChildNodes)
			{
				oAtt = oWindow.SelectSingleNode("id").Attributes[0];
                var oldGuid = new Guid(oAtt.Value);
				var newGuid = alWindows.GetNewGuid(oldGuid);
				if(newGuid == Guid.Empty)
				{
					newGuid = Guid.NewGuid();

					alWindows.AddEntry(newGuid, oldGuid);
				}

				oAtt.Value = newGuid.ToString();
			}

			// additional lines in the windowgroup
			XmlNode oLines = windowgroup.SelectSingleNode("additionallines");
            if (oLines != null)
			{
				// Additional lines in a group take the line's ChildIDs in order from index 0, and
				// more nodes than children throws into the caller's critical-error path. Example:
				// 2 children and 3 additional lines throw, while 2 and 2 map the nodes to children
				// 0 and 1.
				if(oLines.ChildNodes.Count > oLineItemID.ChildIDs.Count)
					throw new Exception("UnitConfig / LineItem mismatch.  More lineitems exist in the UnitConfig than were previously saved to the database");
				int iCurrLine = 0;
				foreach(XmlNode oLine in oLines.ChildNodes)
				{
					oAtt = oLine.Attributes[0];
                    var lineItemID = ((LineItemID)oLineItemID.ChildIDs[iCurrLine]).ParentLineItemID;
					oAtt.Value = lineItemID.ToString();
					++iCurrLine;
				}
			}

			// Child windowgroups
			XmlNode oChildren = windowgroup.SelectSingleNode("Children");
			if(oChildren != null)
			{
				// Nested groups also index ChildIDs from 0, the same list the additional lines
				// used. Each recursive call handles one child line and its descendants with the
				// same shared GUID tables.
				int iCurrChild = 0;
				foreach(XmlNode oChild in oChildren.ChildNodes)
				{
					// Call this function recursively for each of the window groups contained in the windowgroup
					ModifyWindowGroupingsXML(oChild, (LineItemID)oLineItemID.ChildIDs[iCurrChild], alWindows, alWindowSets);
					iCurrChild++;
				}
			}
		}

		/// <summary>
		/// Old-to-new GUID map kept as an unsorted list; lookups are linear and return the first
		/// match.
		/// </summary>
		class GuidToGuidList : ArrayList
		{
			/// <summary>
			/// Returns Guid.Empty when oldGuid has no entry, which callers test to decide whether
			/// to create a mapping.
			/// </summary>
			public Guid GetNewGuid(Guid oldGuid)
			{
				Guid containingGuid = Guid.Empty;

				foreach(GuidToGuid gtg in this)
				{
					if(gtg.OldGuid == oldGuid)
					{
						containingGuid = gtg.NewGuid;
						break;
					}
				}

				return containingGuid;
			}

			/// <summary>
			/// Appends without checking for an existing entry. ModifyWindowGroupingsXML calls it
			/// only after a failed lookup, which keeps one entry per old GUID.
			/// </summary>
			public void AddEntry(Guid newGuid, Guid oldGuid)
			{
				GuidToGuid gtg = new GuidToGuid();
				gtg.NewGuid = newGuid;
				gtg.OldGuid = oldGuid;
				Add(gtg);
			}
		}
		/// <summary>
		/// One mapping pair; its public fields are set by AddEntry and read by GetNewGuid.
		/// </summary>
		class GuidToGuid
		{
			public Guid OldGuid;
			public Guid NewGuid;
		}

		/// <summary>
		/// Builds the child tree depth-first in the line's LineItems order. Only ValueAdd children
		/// are dropped by type, and canceled children follow the same rule as top-level lines.
		/// </summary>
		private static void AddChildren(LineItemID lid, clsLineItem oLI, bool bEnablePOFunctionality, bool includeCancelledLines)
		{
			foreach(clsLineItem childLI in oLI.LineItems)
			{
                if (childLI.ConfiguratorType != ConfiguratorTypes.ValueAdd && 
                    ((!bEnablePOFunctionality || childLI.Canceled == CanceledStatus.False) || includeCancelledLines))
				{
					LineItemID childLID = new LineItemID();
					childLID.ParentLineItemID = childLI.LineItemID;
					AddChildren(childLID, childLI, bEnablePOFunctionality, includeCancelledLines);
					lid.ChildIDs.Add(childLID);
				}
			}
		}

		/// <summary>
		/// Linear membership test over a list of boxed GUIDs; every element must be a Guid or the
		/// cast throws.
		/// </summary>
		private static bool HasWindowset(Guid ID, ArrayList list)
		{
			bool bFound = false;
			foreach(object oID in list)
			{
				if((Guid)oID == ID)
				{
					bFound = true;
					break;
				}
			}
			return bFound;
		}

		/// <summary>
		/// Same linear search as HasWindowset, with the list and ID arguments in the opposite
		/// order.
		/// </summary>
		private static bool HasMull(ArrayList MullIDs, Guid ID)
		{
			bool bFound = false;
			foreach(object oID in MullIDs)
			{
				if((Guid)oID == ID)
				{
					bFound = true;
					break;
				}
			}
			return bFound;
		}

		/// <summary>
		/// True as soon as any window of the windowset has an id found in the list.
		/// ArrayList.Contains uses Equals, so boxed Guid values compare by value.
		/// </summary>
		private static bool HasWindow(XmlNode windowset, ArrayList windows)
		{
			bool bFound = false;
			foreach(XmlNode oWindow in windowset.SelectSingleNode("windows").ChildNodes)
			{
				Guid windowID = new Guid(oWindow.SelectSingleNode("id").Attributes[0].Value);
				if(windows.Contains(windowID))
				{
					bFound = true;
					break;
				}
			}
			return bFound;
		}

		/// <summary>
		/// These three wrappers only choose which list under each window group GetIDsForLine
		/// collects.
		/// </summary>
		private static ArrayList GetMullsForLine(XmlDocument xml, Guid LineItemID)
		{
			return GetIDsForLine(xml, LineItemID, "mulls");
		}

		private static ArrayList GetWindowsetsForLine(XmlDocument xml, Guid LineItemID)
		{
			return GetIDsForLine(xml, LineItemID, "windowsets");
		}

		private static ArrayList GetWindowsForLine(XmlDocument xml, Guid LineItemID)
		{
			return GetIDsForLine(xml, LineItemID, "windows");
		}

		// Collects the ids of the given child list of every window group that belongs to the line
		// (or of all window groups when the line id is empty)
		private static ArrayList GetIDsForLine(XmlDocument xml, Guid LineItemID, string listName)
		{
			ArrayList alIDs = new ArrayList();
			if(xml.DocumentElement != null)
			{
				// Only direct children of windowgroupings are visited, not groups nested under
				// Children. A document without a root yields an empty list.
				foreach(XmlNode oWindowGroup in xml.DocumentElement.SelectSingleNode("windowgroupings").ChildNodes)
				{
					Guid groupID = new Guid(oWindowGroup.SelectSingleNode("id").Attributes[0].Value);
					// After the rewrite, group IDs equal line IDs, so filtering by LineItemID
					// returns the items in that line's own group.
					if(groupID == LineItemID || LineItemID == Guid.Empty)
					{
						foreach(XmlNode oItem in oWindowGroup.SelectSingleNode(listName).ChildNodes)
							alIDs.Add(new Guid(oItem.SelectSingleNode("id").Attributes[0].Value));
					}
				}
			}
			return alIDs;
		}

		/// <summary>
		/// Typed wrapper over ArrayList. The new indexer hides the base one and casts, so a
		/// non-Question element fails only when read through it.
		/// </summary>
		class QuestionList : ArrayList
		{
			public new Question this[int indexin]
			{
				get { return (Question)(base[indexin]); }
				set { base[indexin] = value; }
			}

			/// <summary>
			/// Orders questions by ID using String.Compare, which is culture-sensitive and puts a
			/// null ID before any string; IDs "b" and "a" end as "a", "b".
			/// </summary>
			public override void Sort()
			{
				Sort(new QuestionComparer());
			}
			/// <summary>
			/// Wraps each question's own fragment in a questions element carrying the version.
			/// WriteRaw inserts the text unescaped, so the result is only as well-formed as each
			/// fragment. Element order follows list order, so sorting first gives stable output for
			/// the same data.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				oXML.WriteStartElement("questions");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				foreach(Question oQuestion in this)
					oXML.WriteRaw(oQuestion.GetSerialization(HashVersion));

				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class Question
		{
			public Question(){}
			public Question(string ID, string CurrentStringValue, string CurrentFloatValue)
			{
				m_strID = ID;
				m_strCurrentStringValue = CurrentStringValue;
				m_strCurrentFloatValue = CurrentFloatValue;
			}
			private string m_strID;
			/// <summary>
			/// Neither constructor sets this, so it keeps the default Guid until assigned.
			/// </summary>
			private Guid m_gCurrentAnswerID;
			private string m_strCurrentStringValue;
			private string m_strCurrentFloatValue;

			public string ID { get { return m_strID; } set { m_strID = value; } }
			public string CurrentStringValue { get { return m_strCurrentStringValue; } set { m_strCurrentStringValue = value; } }
			public string CurrentFloatValue { get { return m_strCurrentFloatValue; } set { m_strCurrentFloatValue = value; } }
			public Guid CurrentAnswerID { get { return m_gCurrentAnswerID; } set { m_gCurrentAnswerID = value; } }

			/// <summary>
			/// Always writes id, floatvalue, stringvalue and currentanswerid in that order. A fresh
			/// XmlWriter on a StringBuilder is closed before the text is read, so everything
			/// buffered is in the returned string.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the question Block
				oXML.WriteStartElement("question");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				// question id
				oXML.WriteStartElement("id");
				oXML.WriteString(m_strID);
				oXML.WriteEndElement();

				// currentvalue
				oXML.WriteStartElement("floatvalue");
				oXML.WriteString(m_strCurrentFloatValue);
				oXML.WriteEndElement();

				// stringvalue
				oXML.WriteStartElement("stringvalue");
				oXML.WriteString(m_strCurrentStringValue);
				oXML.WriteEndElement();

				oXML.WriteStartElement("currentanswerid");
				oXML.WriteString(m_gCurrentAnswerID.ToString());
				oXML.WriteEndElement();

				// End of the question Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		/// <summary>
		/// Casts both arguments, so the list being sorted must hold only Question objects.
		/// </summary>
		class QuestionComparer : IComparer
		{
			public int Compare(object obj1, object obj2)
			{
				Question oX = (Question)obj1;
				Question oY = (Question)obj2;
				return String.Compare(oX.ID, oY.ID);
			}
		}

		/// <summary>
		/// No Sort override, so mulls are written in insertion order.
		/// </summary>
		class MullList : ArrayList
		{
			public new Mull this[int indexin]
			{
				get { return (Mull)(base[indexin]); }
				set { base[indexin] = value; }
			}

			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				oXML.WriteStartElement("mulls");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				foreach(Mull oMull in this)
					oXML.WriteRaw(oMull.GetSerialization(HashVersion));

				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class Mull
		{
			public Mull(){}
			public Mull(string WSID, string Value, string StartX, string StartY, string Height, string Width)
			{
				m_strWSID		= WSID;
				m_strValue		= Value;
				m_strHeight		= Height;
				m_strWidth		= Width;
			}
			private string m_strWSID;
			private string m_strValue;
			private string m_strHeight;
			private string m_strWidth;

			public string WSID		{ get { return m_strWSID; } set { m_strWSID = value; } }
			public string Value		{ get { return m_strValue; } set { m_strValue = value; } }
			public string Height	{ get { return m_strHeight; } set { m_strHeight = value; } }
			public string Width		{ get { return m_strWidth; } set { m_strWidth = value; } }

			/// <summary>
			/// Writes height, value, width and wsid in that fixed order inside a versioned mull
			/// element.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the Mull Block
				oXML.WriteStartElement("mull");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				oXML.WriteStartElement("height");
				oXML.WriteString(m_strHeight);
				oXML.WriteEndElement();

				oXML.WriteStartElement("value");
				oXML.WriteString(m_strValue);
				oXML.WriteEndElement();

				oXML.WriteStartElement("width");
				oXML.WriteString(m_strWidth);
				oXML.WriteEndElement();

				oXML.WriteStartElement("wsid");
				oXML.WriteString(m_strWSID);
				oXML.WriteEndElement();

				// End of the Mull Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class DimensionList : ArrayList
		{
			public new Dimension this[int indexin]
			{
				get { return (Dimension)(base[indexin]); }
				set { base[indexin] = value; }
			}

			/// <summary>
			/// Orders dimensions by ID with the same culture-sensitive String.Compare rule as
			/// questions.
			/// </summary>
			public override void Sort()
			{
				Sort(new DimensionComparer());
			}
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the dimensions Block
				oXML.WriteStartElement("dimensions");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				foreach(Dimension currObj in this)
					oXML.WriteRaw(currObj.GetSerialization(HashVersion));

				// End of the dimensions Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class Dimension
		{
			public Dimension(){}

			public Dimension(string ID, string Value)
			{
				m_strID = ID;
				m_strValue = Value;
			}
			private string m_strID;
			private string m_strValue;

			public string ID { get { return m_strID; } set { m_strID = value; } }
			public string Value { get { return m_strValue; } set { m_strValue = value; } }

			/// <summary>
			/// The dimension's value goes out under a floatvalue element after its id.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the dimension Block
				oXML.WriteStartElement("dimension");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				oXML.WriteStartElement("id");
				oXML.WriteString(m_strID);
				oXML.WriteEndElement();

				// currentvalue
				oXML.WriteStartElement("floatvalue");
				oXML.WriteString(m_strValue);
				oXML.WriteEndElement();

				// End of the dimension Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class DimensionComparer : IComparer
		{
			public int Compare(object obj1, object obj2)
			{
				Dimension oX = (Dimension)obj1;
				Dimension oY = (Dimension)obj2;
				return String.Compare(oX.ID, oY.ID);
			}
		}

		class WindowList : ArrayList
		{
			public new Window this[int indexin]
			{
				get { return (Window)(base[indexin]); }
				set { base[indexin] = value; }
			}

			/// <summary>
			/// Overrides ArrayList.Sort so the windows themselves keep their order; only each
			/// window's questions and dimensions are sorted.
			/// </summary>
			public override void Sort()
			{
				foreach(Window window in this)
					window.Sort();
			}
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the windows Block
				oXML.WriteStartElement("windows");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				foreach(Window oWindow in this)
					oXML.WriteRaw(oWindow.GetSerialization(HashVersion));

				// End of the windows Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class Window
		{
			/// <summary>
			/// Assigns through the properties. GrilleApp and GrillePattern stay null and are then
			/// left out of the serialization.
			/// </summary>
			public Window()
			{
				Questions = new QuestionList();
				Dimensions = new DimensionList();

				m_alGlassList = new GlassList();
			}
			/// <summary>
			/// Questions and Dimensions are taken by reference from the caller. Sort and
			/// GetSerialization call into both, so they must not be null.
			/// </summary>
			public Window(int Wid, string Height, string Width, string StartX, string StartY, int Facing, 
				QuestionList Questions, DimensionList Dimensions)
			{
				m_alGlassList = new GlassList();

				m_iWid = Wid;
				m_strHeight = Height;
				m_strWidth = Width;
				m_strStartX = StartX;
				m_strStartY = StartY;
				m_iFacing = Facing;
				m_alQuestions = Questions;
				m_alDimensions = Dimensions;
			}
			private int m_iWid;
			private string m_strHeight;
			private string m_strWidth;
			private string m_strStartX;
			private string m_strStartY;
			private int m_iFacing;
			private QuestionList m_alQuestions;
			private DimensionList m_alDimensions;
			private GrilleApp m_GrilleApp;
			private GrillePattern m_GrillePattern;
			private GlassList m_alGlassList;
			private int m_iWSID;

			public int Wid { get { return m_iWid; } set { m_iWid = value; } }
			public int WSID { get { return m_iWSID; } set { m_iWSID = value; } }
			public string Height { get { return m_strHeight; } set { m_strHeight = value; } }
			public string Width { get { return m_strWidth; } set { m_strWidth = value; } }
			public string StartX { get { return m_strStartX; } set { m_strStartX = value; } }
			public string StartY { get { return m_strStartY; } set { m_strStartY = value; } }
			public int Facing { get { return m_iFacing; } set { m_iFacing = value; } }
			public GrillePattern GrillePattern { get { return m_GrillePattern; } set { m_GrillePattern = value; } }
			public GrilleApp GrilleApp { get { return m_GrilleApp; } set { m_GrilleApp = value; } }
			public QuestionList Questions { get { return m_alQuestions; } set { m_alQuestions = value; } }
			public DimensionList Dimensions { get { return m_alDimensions; } set { m_alDimensions = value; } }
			public GlassList Glass { get { return m_alGlassList; } set { m_alGlassList = value; } }

			/// <summary>
			/// Only questions and dimensions are sorted; glass and grille content keep their order.
			/// </summary>
			public void Sort()
			{
				m_alQuestions.Sort();
				m_alDimensions.Sort();
			}

			/// <summary>
			/// Fixed child order: dimensions, glasses, questions, the optional grilleapp and
			/// grillepattern, then facing, wid, wsid, height and width. Integers are written with
			/// ToString, so an unset WSID appears as 0.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the Window Block
				oXML.WriteStartElement("window");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				// dimensions
				oXML.WriteRaw(m_alDimensions.GetSerialization(HashVersion));

				// glasses
				oXML.WriteRaw(m_alGlassList.GetSerialization(HashVersion));

				// questions of the window
				oXML.WriteRaw(m_alQuestions.GetSerialization(HashVersion));

				// grilleapp
				if(m_GrilleApp != null)
					oXML.WriteRaw(m_GrilleApp.GetSerialization(HashVersion));

				// grillepattern
				if(m_GrillePattern != null)
					oXML.WriteRaw(m_GrillePattern.GetSerialization(HashVersion));

				// facing of the window
				oXML.WriteStartElement("facing");
				oXML.WriteString(m_iFacing.ToString());
				oXML.WriteEndElement();

				// wid
				oXML.WriteStartElement("wid");
				oXML.WriteString(m_iWid.ToString());
				oXML.WriteEndElement();

				// wsid
				oXML.WriteStartElement("wsid");
				oXML.WriteString(m_iWSID.ToString());
				oXML.WriteEndElement();

				// height
				oXML.WriteStartElement("height");
				oXML.WriteString(m_strHeight);
				oXML.WriteEndElement();

				// width
				oXML.WriteStartElement("width");
				oXML.WriteString(m_strWidth);
				oXML.WriteEndElement();

				// End of the Window Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class WrappingList : ArrayList
		{
			public new Wrapping this[int indexin]
			{
				get { return (Wrapping)(base[indexin]); }
				set { base[indexin] = value; }
			}

			/// <summary>
			/// Wraps each wrapping's fragment, in list order, in a versioned wrappings element.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the wrappings Block
				oXML.WriteStartElement("wrappings");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				foreach(Wrapping currWrapping in this)
					oXML.WriteRaw(currWrapping.GetSerialization(HashVersion));

				// End of the wrappings Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class Wrapping
		{
			public Wrapping()
			{
				Windows = new WindowList();
				Mulls = new MullList();
				Questions = new QuestionList();
			}
			/// <summary>
			/// Takes the three lists by reference without null checks, and Sort and
			/// GetSerialization use them. The default constructor instead starts each list empty.
			/// </summary>
			public Wrapping(int WrapID, WindowList Windows, MullList Mulls, QuestionList Questions)
			{
				m_iWrapID = WrapID;
				m_alWindows = Windows;
				m_alMulls = Mulls;
				m_alQuestions = Questions;
			}
			private int m_iWrapID;
			private WindowList m_alWindows;
			private MullList m_alMulls;
			private QuestionList m_alQuestions;

			public int WrapID { get { return m_iWrapID; } set { m_iWrapID = value; } }
			public WindowList Windows { get { return m_alWindows; } set { m_alWindows = value; } }
			public MullList Mulls { get { return m_alMulls; } set { m_alMulls = value; } }
			public QuestionList Questions { get { return m_alQuestions; } set { m_alQuestions = value; } }

			/// <summary>
			/// Sorts questions and, through the WindowList override, each window's contents; mulls
			/// keep insertion order.
			/// </summary>
			public void Sort()
			{
				m_alQuestions.Sort();
				Windows.Sort();
			}
			/// <summary>
			/// Produces the unitconfighash element: mulls, questions, windows, then WrapID, with
			/// each list wrapped and carrying the same version attribute.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the unitconfighash Block
				oXML.WriteStartElement("unitconfighash");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				// mulls
				oXML.WriteRaw(m_alMulls.GetSerialization(HashVersion));

				// questions
				oXML.WriteRaw(m_alQuestions.GetSerialization(HashVersion));

				// windows
				oXML.WriteRaw(m_alWindows.GetSerialization(HashVersion));

				// WrappingID
				oXML.WriteStartElement("WrapID");
				oXML.WriteString(m_iWrapID.ToString());
				oXML.WriteEndElement();
				// End of the unitconfighash Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class GrilleApp
		{
			public GrilleApp(){ Questions = new QuestionList();	}
			public GrilleApp(int ID, QuestionList Questions)
			{
				m_iID = ID;
				m_alQuestions = Questions;
			}
			private int m_iID;
			private QuestionList m_alQuestions;

			public int ID { get { return m_iID; } set { m_iID = value; } }
			public QuestionList Questions { get { return m_alQuestions; } set { m_alQuestions = value; } }

			public void Sort()
			{
				m_alQuestions.Sort();
			}
			/// <summary>
			/// Writes the id as an integer followed by the nested questions fragment.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the grilleapp Block
				oXML.WriteStartElement("grilleapp");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				// id
				oXML.WriteStartElement("id");
				oXML.WriteString(m_iID.ToString());
				oXML.WriteEndElement();

				// questions
				oXML.WriteRaw(m_alQuestions.GetSerialization(HashVersion));

				// End of the grilleapp Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class GrillePattern
		{
			public GrillePattern()
			{
				Questions = new QuestionList();
				m_alGrilleBars = new GrilleBarList();
			}
			public GrillePattern(int ID, QuestionList Questions)
			{
				m_alGrilleBars = new GrilleBarList();

				m_iID = ID;
				m_alQuestions = Questions;
			}
			private int m_iID;
			private QuestionList m_alQuestions;
			private GrilleBarList m_alGrilleBars;

			public int ID { get { return m_iID; } set { m_iID = value; } }
			public QuestionList Questions { get { return m_alQuestions; } set { m_alQuestions = value; } }
			public GrilleBarList GrilleBars { get { return m_alGrilleBars; } set { m_alGrilleBars = value; } }

			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the grillepattern Block
				oXML.WriteStartElement("grillepattern");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				// id
				oXML.WriteStartElement("id");
				oXML.WriteString(m_iID.ToString());
				oXML.WriteEndElement();

				// questions
				oXML.WriteRaw(m_alQuestions.GetSerialization(HashVersion));

				// End of the grillepattern Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}

			public void Sort()
			{
				m_alQuestions.Sort();
			}
		}

		class GrilleBarList : ArrayList
		{
			public new GrilleBar this[int indexin]
			{
				get { return (GrilleBar)(base[indexin]); }
				set { base[indexin] = value; }
			}

			/// <summary>
			/// Wraps each bar's fragment, in list order, in a versioned grillebars element.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the grillebars Block
				oXML.WriteStartElement("grillebars");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				foreach(GrilleBar currGrilleBar in this)
					oXML.WriteRaw(currGrilleBar.GetSerialization(HashVersion));

				// End of the grillebars Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class GrilleBar
		{
			public GrilleBar(){}

			public GrilleBar(bool EndTouch, bool StartTouch, 
				string StartX, string StartY, string DrawEndX, string DrawEndY, string DrawStartX, string DrawStartY, 
				string EndRad, int GrilleBarType, string Length,
				string Radius, string StartRadius, string FillType)
			{
				m_boolEndTouch = EndTouch;
				m_boolStartTouch = StartTouch;

				m_strDrawEndX = DrawEndX;
				m_strDrawEndY = DrawEndY;
				m_strDrawStartX = DrawStartX;
				m_strDrawStartY = DrawStartY;

				m_strEndRad = EndRad;
				m_iGrilleBarType = GrilleBarType;
				m_strLength = Length;
				m_strRadius = Radius;
				m_strStartRadius = StartRadius;
				m_strFillType = FillType;
			}
			private bool m_boolEndTouch;
			private bool m_boolStartTouch;
			private string m_strDrawEndX;
			private string m_strDrawEndY;
			private string m_strDrawStartX;
			private string m_strDrawStartY;
			private string m_strEndRad;
			private int m_iGrilleBarType;
			private string m_strLength;
			private string m_strRadius;
			private string m_strStartRadius;
			private string m_strFillType;

			public bool EndTouch { get { return m_boolEndTouch; } set { m_boolEndTouch = value; } }
			public bool StartTouch { get { return m_boolStartTouch; } set { m_boolStartTouch = value; } }
			public string DrawEndX { get { return m_strDrawEndX; } set { m_strDrawEndX = value; } }
			public string DrawEndY { get { return m_strDrawEndY; } set { m_strDrawEndY = value; } }
			public string DrawStartX { get { return m_strDrawStartX; } set { m_strDrawStartX = value; } }
			public string DrawStartY { get { return m_strDrawStartY; } set { m_strDrawStartY = value; } }
			public string EndRad { get { return m_strEndRad; } set { m_strEndRad = value; } }
			public int GrilleBarType { get { return m_iGrilleBarType; } set { m_iGrilleBarType = value; } }
			public string Length { get { return m_strLength; } set { m_strLength = value; } }
			public string Radius { get { return m_strRadius; } set { m_strRadius = value; } }
			public string StartRadius { get { return m_strStartRadius; } set { m_strStartRadius = value; } }
			public string FillType { get { return m_strFillType; } set { m_strFillType = value; } }

			/// <summary>
			/// Booleans come out as True or False through Boolean.ToString. Element order is fixed:
			/// endtouch, starttouch, grillebartype, the four draw coordinates, endrad, filltype,
			/// length, radius and startradius.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the grillebar Block
				oXML.WriteStartElement("grillebar");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				// endtouch
				oXML.WriteStartElement("endtouch");
				oXML.WriteString(m_boolEndTouch.ToString());
				oXML.WriteEndElement();

				// starttouch
				oXML.WriteStartElement("starttouch");
				oXML.WriteString(m_boolStartTouch.ToString());
				oXML.WriteEndElement();

				// grillebartype
				oXML.WriteStartElement("grillebartype");
				oXML.WriteString(m_iGrilleBarType.ToString());
				oXML.WriteEndElement();

				// drawendx
				oXML.WriteStartElement("drawendx");
				oXML.WriteString(m_strDrawEndX);
				oXML.WriteEndElement();

				// drawendy
				oXML.WriteStartElement("drawendy");
				oXML.WriteString(m_strDrawEndY);
				oXML.WriteEndElement();

				// drawstartx
				oXML.WriteStartElement("drawstartx");
				oXML.WriteString(m_strDrawStartX);
				oXML.WriteEndElement();

				// drawstarty
				oXML.WriteStartElement("drawstarty");
				oXML.WriteString(m_strDrawStartY);
				oXML.WriteEndElement();

				// endrad
				oXML.WriteStartElement("endrad");
				oXML.WriteString(m_strEndRad);
				oXML.WriteEndElement();

				// filltype
				oXML.WriteStartElement("filltype");
				oXML.WriteString(m_strFillType);
				oXML.WriteEndElement();

				// length
				oXML.WriteStartElement("length");
				oXML.WriteString(m_strLength);
				oXML.WriteEndElement();

				// radius
				oXML.WriteStartElement("radius");
				oXML.WriteString(m_strRadius);
				oXML.WriteEndElement();

				// startradius
				oXML.WriteStartElement("startradius");
				oXML.WriteString(m_strStartRadius);
				oXML.WriteEndElement();

				// End of the grillebar Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class GlassList : ArrayList
		{
			public new Glass this[int indexin]
			{
				get { return (Glass)(base[indexin]); }
				set { base[indexin] = value; }
			}

			/// <summary>
			/// Wraps each glass fragment, in list order, in a versioned glasses element.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the glasses Block
				oXML.WriteStartElement("glasses");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				foreach(Glass currGlass in this)
					oXML.WriteRaw(currGlass.GetSerialization(HashVersion));

				// End of the glasses Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class Glass
		{
			public Glass()
			{
				m_alQuestions = new QuestionList();
			}
			public Glass(int GlassNumber, string StartX, string StartY, string Width, string Height,
				string DOStartX, string DOStartY, string DOWidth, string DOHeight, int Facing, int Shape,
				QuestionList Questions)
			{
				m_alQuestions = new QuestionList();

				m_iGlassNumber = GlassNumber;
				m_strWidth = Width;
				m_strHeight = Height;
				m_iFacing = Facing;
				m_iShape = Shape;
				m_alQuestions = Questions;
			}
			private int m_iGlassNumber;
			private string m_strWidth;
			private string m_strHeight;
			private int m_iFacing;
			private int m_iShape;
			private QuestionList m_alQuestions;

			/// <summary>
			/// Only the question list goes into the output; number, size, facing and shape are not
			/// written.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the glass Block
				oXML.WriteStartElement("glass");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				// questions
				oXML.WriteRaw(m_alQuestions.GetSerialization(HashVersion));
				
				// End of the glass Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}

			public int GlassNumber { get { return m_iGlassNumber; } set { m_iGlassNumber = value; } }
			public string Width { get { return m_strWidth; } set { m_strWidth = value; } }
			public string Height { get { return m_strHeight; } set { m_strHeight = value; } }
			public int Facing { get { return m_iFacing; } set { m_iFacing = value; } }
			public int Shape{ get { return m_iShape; } set { m_iShape = value; } }
			public QuestionList Questions { get { return m_alQuestions; } set { m_alQuestions = value; } }
			public void Sort()
			{
				m_alQuestions.Sort();
			}
		}

		class GridPositionList : ArrayList
		{
			public new GridPosition this[int indexin]
			{
				get { return (GridPosition)(base[indexin]); }
				set { base[indexin] = value; }
			}

			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the Grid Positions Block
				oXML.WriteStartElement("gridpositions");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				foreach(GridPosition oPosition in this)
					oXML.WriteRaw(oPosition.GetSerialization(HashVersion));

				// End of the Grid Positions Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}

		class GridPosition
		{
			public GridPosition(){}
			public GridPosition(int Col, int Row)
			{
				m_iCol = Col;
				m_iRow = Row;
			}
			private int m_iCol;
			private int m_iRow;

			public int Col { get { return m_iCol; } set { m_iCol = value; } }
			public int Row { get { return m_iRow; } set { m_iRow = value; } }

			/// <summary>
			/// Writes col then row as integers inside a versioned gridposition element.
			/// </summary>
			public string GetSerialization(int HashVersion)
			{
				StringBuilder oSB = new StringBuilder();
				XmlWriter oXML = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

				// Start of the gridposition Block
				oXML.WriteStartElement("gridposition");
				oXML.WriteAttributeString("Version", HashVersion.ToString());

				// col
				oXML.WriteStartElement("col");
				oXML.WriteString(m_iCol.ToString());
				oXML.WriteEndElement();

				// row
				oXML.WriteStartElement("row");
				oXML.WriteString(m_iRow.ToString());
				oXML.WriteEndElement();

				// End of the gridposition Block
				oXML.WriteEndElement();

				oXML.Flush();
				oXML.Close();
				return oSB.ToString();
			}
		}
	}
}

/*
 * Compares an old and a new unit configuration XML document and groups the differences by position
 * in the new document. GetAttributeChanges walks window groups (for a room), windowsets, windows,
 * grilles, glass grille data, subunits and window groupings. It pairs each new node with an old
 * one either by index or through the id and BackendID lookup in GetCorrespondingXMLNode.
 * ProcessQuestionGroups and ProcessQuestions pair questions, pass each new one to CompareQuestions
 * and each leftover old one to CreateChangeForUnmatchedQuestion. A side missing from the other
 * document shows as the QuestionNotInCurrentPK or QuestionNotInPreviousPK text.
 */
using System.Xml;
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class UnitConfigurationComparisonHelper
    {
        /// <summary>
        /// Creates a dictionary that groups together attribute changes previous unit configuration xml and the new unit configuration xml.
        /// </summary>
        public static Dictionary<string, List<AttributeChange>> GetAttributeChanges(string oldUnitConfigXml, string newUnitConfigXml, bool matchOnIndex)
        {
            // Returns an empty dictionary when either string is null or empty. Keys take the forms
            // "Windowset #n", "Unit #n-m", "Unit #n-m, Subunit #k" and "Wrapping #n", and a key is
            // added only when its list holds at least one change. When matchOnIndex is true, a
            // node pairs with the old node at the same child position if one exists; otherwise it
            // pairs by id.
            Dictionary<string, List<AttributeChange>> changes = new Dictionary<string, List<AttributeChange>>();
            if (!string.IsNullOrEmpty(oldUnitConfigXml) && !string.IsNullOrEmpty(newUnitConfigXml))
            {
                XmlDocument oldDoc = new XmlDocument();
                oldDoc.LoadXml(oldUnitConfigXml);

                XmlDocument newDoc = new XmlDocument();
                newDoc.LoadXml(newUnitConfigXml);

                XmlNode oNode = null;
                XmlNode oWSGNode = null;
                XmlNode oWSGCommonNode = null;
                XmlNode nWSGNode = null;
                XmlNode nWSNode = null;
                XmlNode nWindowsNode = null;
                XmlNode nWindowNode = null;
                XmlNode subUnitNode = null;
                XmlNode oWindowNode = null;
                XmlNode oWSNode = null;
                XmlNode pcnNode = null;
                XmlNode pcoNode = null;

                List<XmlNode> unitTypeNodes = new List<XmlNode>();

                // These counters live outside the window group loop, so in a room the numbering
                // continues across groups: two groups with two windowsets each give Windowset #1
                // to #4, not #1 and #2 twice. They also count new nodes that found no old partner,
                // so the numbers follow positions in the new document and every dictionary key
                // stays distinct.
                int processedWindowings = 0;
                int processedWindowsets = 0;
                int processedWindows = 0;
                string changeKey = string.Empty;

                bool isRoomConfig = false;
                XmlNode newConfigParentNode = newDoc.DocumentElement;
                XmlNode oldConfigParentNode = oldDoc.DocumentElement;

                // A root element whose name starts with "room" holds several window groups, each
                // compared separately; any other root is treated as a single unit.
                if (newConfigParentNode.Name.StartsWith("room"))
                {
                    isRoomConfig = true;
                    foreach (XmlNode nRoomNode in newConfigParentNode.SelectNodes("windowgroups/windowgroup"))
                    {
                        unitTypeNodes.Add(nRoomNode);
                    }
                    // For a room, the old side becomes its windowgroups element, whose children
                    // are paired with the new window groups below.
                    oldConfigParentNode = oldConfigParentNode.SelectSingleNode("windowgroups");
                }
                else
                {
                    unitTypeNodes.Add(newConfigParentNode);
                }

                for (int r = 0; r < unitTypeNodes.Count; r++)
                {
                    XmlNode typeNode = unitTypeNodes[r];
                    // Outside a room, the new root is always paired with the old root.
                    XmlNode matchingOldTypeNode = oldConfigParentNode;
                    if (isRoomConfig)
                    {
                        // In a room with matchOnIndex, the r-th new window group pairs with the
                        // r-th child of the old windowgroups element. When the old room has fewer
                        // groups, or matchOnIndex is false, the pairing goes through id or
                        // BackendID with the windowgroup element name.
                        if(matchOnIndex && r < oldConfigParentNode.ChildNodes.Count)
                        {
                            matchingOldTypeNode = oldConfigParentNode.ChildNodes[r];
                        }
                        else
                        {
                            matchingOldTypeNode = GetCorrespondingXMLNode(typeNode, oldConfigParentNode, "windowgroup");
                        }
                    }

                    // A window group with no old partner is skipped entirely, including its
                    // windowsets and its window groupings.
                    if (typeNode != null && matchingOldTypeNode != null)
                    {
                        nWSGNode = typeNode.SelectSingleNode("windowsets");
                        oWSGNode = matchingOldTypeNode.SelectSingleNode("windowsets");

                        // Both sides need a windowsets element; if either lacks one, the
                        // windowset, window, grille and subunit comparisons are all skipped for
                        // this group, though window groupings are still compared below.
                        if (nWSGNode != null && oWSGNode != null)
                        {
                            for (int i = 0; i < nWSGNode.ChildNodes.Count; ++i)
                            {
                                // The counter goes up before the match is tried, so a windowset
                                // without an old partner still uses up its number.
                                // processedWindows restarts at zero for each windowset, giving
                                // keys such as Unit #2-1 for the first window of the second
                                // windowset.
                                processedWindowsets++;
                                processedWindows = 0;
                                nWSNode = nWSGNode.ChildNodes[i];
                                oWSGCommonNode = null;
                                // With matchOnIndex, position i in the old list wins even when the
                                // ids differ; the id lookup is used only when matchOnIndex is
                                // false or the old list is shorter.
                                if (matchOnIndex && i < oWSGNode.ChildNodes.Count)
                                {
                                    oWSGCommonNode = oWSGNode.ChildNodes[i];
                                }
                                else
                                {
                                    oWSGCommonNode = GetCorrespondingXMLNode(nWSNode, oWSGNode, "windowset");
                                }
                                if (oWSGCommonNode != null)
                                {
                                    changeKey = "Windowset #" + processedWindowsets.ToString();
                                    List<AttributeChange> wsgChanges = new List<AttributeChange>();

                                    // Windowset-level dimensions and layout questions share one
                                    // list. ProcessQuestions reads the children of its first
                                    // argument directly, so the new windowset needs both elements.
                                    ProcessQuestions(nWSNode.SelectSingleNode("dimensions"), oWSGCommonNode.SelectSingleNode("dimensions"), "dimension", wsgChanges);
                                    ProcessQuestions(nWSNode.SelectSingleNode("layoutquestions"), oWSGCommonNode.SelectSingleNode("layoutquestions"), "layoutquestion", wsgChanges);

                                    // The windowset entry is added before its windows are walked;
                                    // each window gets its own key and list.
                                    if (wsgChanges.Count > 0)
                                    {
                                        changes.Add(changeKey, wsgChanges);
                                    }

                                    nWindowsNode = nWSNode.SelectSingleNode("windows");
                                    oWSNode = oWSGCommonNode.SelectSingleNode("windows");
    
                                    // Windows are paired the same way as windowsets: by position
                                    // when matchOnIndex holds and the old list is long enough,
                                    // otherwise by id or BackendID within the old windows element.
                                    if (nWindowsNode != null && oWSNode != null)
                                    {
                                        for (int j = 0; j < nWindowsNode.ChildNodes.Count; ++j)
                                        {
                                            // processedWindows counts every new window in this
                                            // windowset, matched or not, so Unit #1-3 always means
                                            // the third window of the first windowset in the new
                                            // document.
                                            processedWindows++;
                                            nWindowNode = nWindowsNode.ChildNodes[j];
                                            oWindowNode = null;
                                            if (matchOnIndex && j < oWSNode.ChildNodes.Count)
                                            {
                                                oWindowNode = oWSNode.ChildNodes[j];
                                            }
                                            else
                                            {
                                                oWindowNode = GetCorrespondingXMLNode(nWindowNode, oWSNode, "window");
                                            }
                                            if (oWindowNode != null)
                                            {
                                                // changeKey is set only after a partner is found,
                                                // and this same key is used for the add that follows
                                                // the grille sections.
                                                changeKey = string.Format("Unit #{0}-{1}", processedWindowsets, processedWindows);
                                                List<AttributeChange> wChanges = new List<AttributeChange>();

                                                // Dimensions, question groups, grille type, grille
                                                // pattern, grille questions and glass grille data
                                                // all add to this one list, which is stored under a
                                                // single Unit key.
                                                ProcessQuestions(nWindowNode.SelectSingleNode("dimensions"), oWindowNode.SelectSingleNode("dimensions"), "dimension", wChanges);
                                                ProcessQuestionGroups(nWindowNode.SelectSingleNode("questiongroups"), oWindowNode.SelectSingleNode("questiongroups"), wChanges);

                                                #region Process Grilles

                                                pcnNode = nWindowNode.SelectSingleNode("grilleapp");
                                                pcoNode = oWindowNode.SelectSingleNode("grilleapp");
                                                string section = "Grille Type";
                                                // The defaults are the placeholder texts, so a side
                                                // without a grilleapp or without a displayname reads
                                                // as missing. For example, a new grille type
                                                // "Colonial" with no old grilleapp records the old
                                                // value as QuestionNotInPreviousPK and the new value
                                                // as "Colonial".
                                                string nValue = CommonLibraryResources.Strings.QuestionNotInCurrentPK;
                                                string oValue = CommonLibraryResources.Strings.QuestionNotInPreviousPK;
                                                bool foundOne = false;

                                                if (pcnNode != null)
                                                {
                                                    oNode = pcnNode.SelectSingleNode("displayname");
                                                    if (oNode != null)
                                                    {
                                                        nValue = XmlUtilities.GetAttrValue(oNode, 0);
                                                        foundOne = true;
                                                    }
                                                }
                                                if (pcoNode != null)
                                                {
                                                    oNode = pcoNode.SelectSingleNode("displayname");

                                                    if (oNode != null)
                                                    {
                                                        oValue = XmlUtilities.GetAttrValue(oNode, 0);
                                                        foundOne = true;
                                                    }
                                                }

                                                // foundOne stops the two placeholders from being
                                                // compared with each other when neither side has a
                                                // displayname. The comparison ignores case, so
                                                // "Standard" and "standard" count as equal. The
                                                // editable flag is false only when the old value is
                                                // null or empty.
                                                if (foundOne && !nValue.Equals(oValue, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    wChanges.Add(new AttributeChange(section, oValue, nValue, !string.IsNullOrEmpty(oValue)));
                                                }

                                                // Grille questions are compared only where a
                                                // grilleapp exists. With no old grilleapp, every new
                                                // question is measured against the
                                                // QuestionNotInPreviousPK text; with no new one,
                                                // every old question is reported through
                                                // CreateChangeForUnmatchedQuestion; when both are
                                                // missing, nothing is added.
                                                if (pcnNode != null && pcoNode != null)
                                                {
                                                    ProcessQuestions(pcnNode.SelectSingleNode("questions"), pcoNode.SelectSingleNode("questions"), "question", wChanges);
                                                }
                                                else if (pcnNode != null && pcoNode == null)
                                                {
                                                    ProcessQuestions(pcnNode.SelectSingleNode("questions"), null, "question", wChanges);
                                                }
                                                else if (pcnNode == null && pcoNode != null)
                                                {
                                                    // This branch reads the children of the old
                                                    // grilleapp's questions element directly, so that
                                                    // element has to exist when only the old side has a
                                                    // grilleapp.
                                                    foreach (XmlNode oNewNode in pcoNode.SelectSingleNode("questions").ChildNodes)
                                                    {
                                                        AttributeChange attrChange = CreateChangeForUnmatchedQuestion(oNewNode);
                                                        if (attrChange != null)
                                                        {
                                                            wChanges.Add(attrChange);
                                                        }
                                                    }
                                                }

                                                // Grille pattern repeats the grille type comparison
                                                // using the grillepattern element, but has no
                                                // question list.
                                                pcnNode = nWindowNode.SelectSingleNode("grillepattern");
                                                pcoNode = oWindowNode.SelectSingleNode("grillepattern");
                                                section = "Grille Pattern";
                                                nValue = CommonLibraryResources.Strings.QuestionNotInCurrentPK;
                                                oValue = CommonLibraryResources.Strings.QuestionNotInPreviousPK;
                                                foundOne = false;

                                                if (pcnNode != null)
                                                {
                                                    oNode = pcnNode.SelectSingleNode("displayname");
                                                    if (oNode != null)
                                                    {
                                                        nValue = XmlUtilities.GetAttrValue(oNode, 0);
                                                        foundOne = true;
                                                    }
                                                }
                                                if (pcoNode != null)
                                                {
                                                    oNode = pcoNode.SelectSingleNode("displayname");

                                                    if (oNode != null)
                                                    {
                                                        oValue = XmlUtilities.GetAttrValue(oNode, 0);
                                                        foundOne = true;
                                                    }
                                                }

                                                if (foundOne && !nValue.Equals(oValue, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    wChanges.Add(new AttributeChange(section, oValue, nValue, !string.IsNullOrEmpty(oValue)));
                                                }

                                                #endregion

                                                #region GrilleData Processing

                                                XmlNode nGrilleDataList = nWindowNode.SelectSingleNode("glasses");
                                                XmlNode oGrilleDataList = oWindowNode.SelectSingleNode("glasses");
                                                // Glass entries are paired by position only,
                                                // whatever matchOnIndex says, and both windows must
                                                // have a glasses element for any grille data to be
                                                // compared.
                                                if (nGrilleDataList != null && oGrilleDataList != null)
                                                {
                                                    for (int glassIndex = 0; glassIndex < nGrilleDataList.ChildNodes.Count; ++glassIndex)
                                                    {

                                                        // Each glass is narrowed to its GrilleData/gds
                                                        // element. pcnNode or pcoNode ends as null when any
                                                        // step is missing, including when the old glasses
                                                        // list is shorter than the new one.
                                                        pcnNode = nGrilleDataList.ChildNodes[glassIndex];
                                                        if (pcnNode != null)
                                                        {
                                                            pcnNode = pcnNode.SelectSingleNode("GrilleData");
                                                        }
                                                        if (pcnNode != null)
                                                        {
                                                            pcnNode = pcnNode.SelectSingleNode("gds");
                                                        }

                                                        pcoNode = null;

                                                        if (glassIndex < oGrilleDataList.ChildNodes.Count)
                                                        {
                                                            pcoNode = oGrilleDataList.ChildNodes[glassIndex];
                                                        }
                                                        if (pcoNode != null)
                                                        {
                                                            pcoNode = pcoNode.SelectSingleNode("GrilleData");
                                                        }
                                                        if (pcoNode != null)
                                                        {
                                                            pcoNode = pcoNode.SelectSingleNode("gds");
                                                        }
                                                        // Every old grille data entry starts as unmatched;
                                                        // entries found by name are removed, so only the
                                                        // leftovers are reported afterwards.
                                                        List<XmlNode> unmatchedOldGrilleData = new List<XmlNode>();
                                                        if (pcoNode != null)
                                                        {
                                                            foreach (XmlNode oldGrilleData in pcoNode.ChildNodes)
                                                            {
                                                                unmatchedOldGrilleData.Add(oldGrilleData);
                                                            }
                                                        }

                                                        if (pcnNode != null)
                                                        {
                                                            for (int k = 0; k < pcnNode.ChildNodes.Count; ++k)
                                                            {
    
                                                                section = string.Empty; //name
                                                                oValue = string.Empty;
                                                                nValue = string.Empty;
                                                                XmlNode grilleDataNode = pcnNode.ChildNodes[k];

                                                                // Entries are matched by the text of their n child,
                                                                // not by position; a new entry with a missing or
                                                                // empty name is skipped.
                                                                oNode = grilleDataNode.SelectSingleNode("n");
                                                                if (oNode != null)
                                                                {
                                                                    section = oNode.InnerText;
                                                                    if(!string.IsNullOrEmpty(section))
                                                                    {
                                                                        XmlNode oldGrilleData = null;
                                                                        if (pcoNode != null)
                                                                        {
                                                                            // The name is placed inside single quotes in the
                                                                            // XPath, so it must not contain a single quote, or
                                                                            // SelectSingleNode throws an XPathException.
                                                                            oldGrilleData = pcoNode.SelectSingleNode("g[n='" + section + "']");
                                                                        }
                                                                        if (oldGrilleData != null)
                                                                        {
                                                                            unmatchedOldGrilleData.Remove(oldGrilleData);
                                                                        }
                                                                        nValue = GetGrilleDataAnswer(grilleDataNode);
                                                                        // With no old match, GetGrilleDataAnswer returns the
                                                                        // QuestionNotInPreviousPK text and
                                                                        // GrilleDataIsEditable gives false. As a result, any
                                                                        // new entry without an old counterpart is reported,
                                                                        // even one whose own answer is empty.
                                                                        oValue = GetGrilleDataAnswer(oldGrilleData);
                                                                        if (!oValue.Equals(nValue, StringComparison.InvariantCultureIgnoreCase))
                                                                        {
                                                                            wChanges.Add(new AttributeChange(section, oValue, nValue, GrilleDataIsEditable(oldGrilleData)));
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }

                                                        // Old entries never matched by name are reported
                                                        // with the QuestionNotInCurrentPK text as the new
                                                        // value, but only when their old answer is
                                                        // non-empty.
                                                        foreach (XmlNode unmatchedGrilleData in unmatchedOldGrilleData)
                                                        {
                                                            section = string.Empty;
                                                            oNode = unmatchedGrilleData.SelectSingleNode("n");
                                                            if (oNode != null)
                                                            {
                                                                section = oNode.InnerText;
                                                                if (!string.IsNullOrEmpty(section))
                                                                {
                                                                    oValue = GetGrilleDataAnswer(unmatchedGrilleData);
                                                                    if (!string.IsNullOrEmpty(oValue))
                                                                    {
                                                                        wChanges.Add(new AttributeChange(section, oValue, CommonLibraryResources.Strings.QuestionNotInCurrentPK, GrilleDataIsEditable(unmatchedGrilleData)));
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                                #endregion
                                                // The window's list is added before subunits are
                                                // processed, so subunit changes stay in their own
                                                // entries.
                                                if (wChanges.Count > 0)
                                                {
                                                    changes.Add(changeKey, wChanges);
                                                }

                                                #region Process Subunits

                                                XmlNode nSubUnitWindows = nWindowNode.SelectSingleNode("subunits");
                                                XmlNode oSubUnitWindows = oWindowNode.SelectSingleNode("subunits");

                                                // Subunits are compared only when both windows have
                                                // a subunits element.
                                                if (nSubUnitWindows != null && oSubUnitWindows != null)
                                                {
                                                    int subUnitIndex = 0;
                                                    for (int p = 0; p < nSubUnitWindows.ChildNodes.Count; ++p)
                                                    {
                                                        // subUnitIndex always equals p + 1, counting every
                                                        // new subunit whether or not it finds an old
                                                        // partner.
                                                        subUnitIndex++;

                                                        subUnitNode = nSubUnitWindows.ChildNodes[p];
                                                        XmlNode oSubUnitNode = null;
                                                        if (matchOnIndex && p < oSubUnitWindows.ChildNodes.Count)
                                                        {
                                                            oSubUnitNode = oSubUnitWindows.ChildNodes[p];
                                                        }
                                                        else
                                                        {
                                                            // Subunits are matched against old children named
                                                            // window, the same element name used for top-level
                                                            // windows.
                                                            oSubUnitNode = GetCorrespondingXMLNode(subUnitNode, oSubUnitWindows, "window");
                                                        }
                                                        if (oSubUnitNode != null)
                                                        {
                                                            changeKey = string.Format("Unit #{0}-{1}, Subunit #{2}", processedWindowsets, processedWindows, subUnitIndex);
                                                            List<AttributeChange> suChanges = new List<AttributeChange>();

                                                            // Subunits compare only dimensions and question
                                                            // groups; grilles and glass data are not checked at
                                                            // this level.
                                                            ProcessQuestions(subUnitNode.SelectSingleNode("dimensions"), oSubUnitNode.SelectSingleNode("dimensions"), "dimension", suChanges);
                                                            ProcessQuestionGroups(subUnitNode.SelectSingleNode("questiongroups"), oSubUnitNode.SelectSingleNode("questiongroups"), suChanges);

                                                            if (suChanges.Count > 0)
                                                            {
                                                                changes.Add(changeKey, suChanges);
                                                            }
                                                        }

                                                    }
                                                }
                                                #endregion
                                            }

                                        }
                                    }

                                }
                            }
                        }
                        // Windowgroupings are read from the current group, so in a room each
                        // window group compares only its own wrappings, even when it has no
                        // windowsets.
                        XmlNode nWindowingNode = typeNode.SelectSingleNode("windowgroupings");
                        XmlNode oWindowingNode = matchingOldTypeNode.SelectSingleNode("windowgroupings");

                        if (nWindowingNode != null && oWindowingNode != null)
                        {
                            // processedWindowings is never reset, so in a room the Wrapping
                            // numbers continue from one window group to the next.
                            for (int i = 0; i < nWindowingNode.ChildNodes.Count; ++i)
                            {
                                processedWindowings++;
                                XmlNode nWrappingNode = nWindowingNode.ChildNodes[i];
                                XmlNode oWrappingNode = null;
                                if (matchOnIndex && i < oWindowingNode.ChildNodes.Count)
                                {
                                    oWrappingNode = oWindowingNode.ChildNodes[i];
                                }
                                else
                                {
                                    oWrappingNode = GetCorrespondingXMLNode(nWrappingNode, oWindowingNode, "windowgrouping");
                                }
                                // A new window grouping without an old partner adds nothing, and
                                // for a matched grouping only question group differences are
                                // listed.
                                if (oWrappingNode != null)
                                {
                                    List<AttributeChange> wrapChanges = new List<AttributeChange>();

                                    ProcessQuestionGroups(nWrappingNode.SelectSingleNode("questiongroups"), oWrappingNode.SelectSingleNode("questiongroups"), wrapChanges);

                                    if (wrapChanges.Count > 0)
                                    {
                                        changes.Add("Wrapping #" + processedWindowings.ToString(), wrapChanges);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return changes;
        }

        /// <summary>
        /// Pairs questions by id or BackendID only, never by position, whatever matchOnIndex says.
        /// Each new question goes to CompareQuestions even without an old partner, in which case
        /// its answer is measured against the QuestionNotInPreviousPK text. Every old question that
        /// no new question claimed then goes to CreateChangeForUnmatchedQuestion. newGroup must not
        /// be null; oldGroup may be.
        /// </summary>
        private static void ProcessQuestions(XmlNode newGroup, XmlNode oldGroup, string questionName, List<AttributeChange> currentChanges)
        {
            List<XmlNode> unmatchedOldQuestions = new List<XmlNode>();
            if (oldGroup != null)
            {
                foreach (XmlNode oldQuestion in oldGroup.ChildNodes)
                {
                    unmatchedOldQuestions.Add(oldQuestion);
                }
            }
            foreach (XmlNode question in newGroup.ChildNodes)
            {
                XmlNode oldQuestion = GetCorrespondingXMLNode(question, oldGroup, questionName);
                // The Contains check handles two new questions matching the same old one: the
                // first removal succeeds and the second is skipped, and both new questions are
                // still compared with it.
                if (oldQuestion != null && unmatchedOldQuestions.Contains(oldQuestion))
                {
                    unmatchedOldQuestions.Remove(oldQuestion);
                }
                AttributeChange attr = CompareQuestions(oldQuestion, question);
                if (attr != null)
                {
                    currentChanges.Add(attr);
                }
            }
            foreach (XmlNode oldQuestion in unmatchedOldQuestions)
            {
                AttributeChange attr = CreateChangeForUnmatchedQuestion(oldQuestion);
                if (attr != null)
                {
                    currentChanges.Add(attr);
                }
            }
        }

        /// <summary>
        /// Does nothing unless both branches exist, so a window that gained or lost its whole
        /// questiongroups element reports no question changes. Otherwise it pairs groups and
        /// compares each group's questions list with ProcessQuestions. Every question in an old
        /// group left unmatched is reported as gone.
        /// </summary>
        private static void ProcessQuestionGroups(XmlNode newGroupBranch, XmlNode oldGroupBranch, List<AttributeChange> currentChanges)
        {
            if (newGroupBranch != null && oldGroupBranch != null)
            {
                List<XmlNode> oldQuestionGroups = new List<XmlNode>();

                foreach (XmlNode oldQuestionGroup in oldGroupBranch.ChildNodes)
                {
                    oldQuestionGroups.Add(oldQuestionGroup);
                }

                // Groups are matched by id or BackendID under the questiongroup element name,
                // never by position.
                foreach (XmlNode questionGroup in newGroupBranch.ChildNodes)
                {
                    XmlNode oldQuestionGroup = GetCorrespondingXMLNode(questionGroup, oldGroupBranch, "questiongroup");

                    if (oldQuestionGroup != null && oldQuestionGroups.Contains(oldQuestionGroup))
                    {
                        oldQuestionGroups.Remove(oldQuestionGroup);
                    }
                    // A new group without an old partner passes null as the old questions, so each
                    // of its visible, named questions is reported against the
                    // QuestionNotInPreviousPK text.
                    ProcessQuestions(questionGroup.SelectSingleNode("questions"), oldQuestionGroup != null ? oldQuestionGroup.SelectSingleNode("questions") : null, "question", currentChanges);
                }

                foreach (XmlNode oldGroup in oldQuestionGroups)
                {
                    // Each unmatched old group needs a questions child for this loop.
                    foreach (XmlNode oldQuestion in oldGroup.SelectSingleNode("questions").ChildNodes)
                    {
                        AttributeChange attr = CreateChangeForUnmatchedQuestion(oldQuestion);
                        if (attr != null)
                        {
                            currentChanges.Add(attr);
                        }
                    }
                }
            }
        }

        private static XmlNode GetCorrespondingXMLNode(XmlNode newNode, XmlNode oldParent, string nodeName)
        {
            XmlNode oldNode = null;
            string matchId = string.Empty;

            if (newNode != null && oldParent != null)
            {
                XmlNode matchNode = newNode.SelectSingleNode("id");
                if (matchNode != null)
                {
                    matchId = XmlUtilities.GetAttrValue(matchNode, 0);
                }
                if (!string.IsNullOrEmpty(matchId))
                {
                    oldNode = oldParent.SelectSingleNode(nodeName + "[id/@Value = '" + matchId + "']");
                }
                if (oldNode == null)
                {
                    matchId = string.Empty;
                    matchNode = newNode.SelectSingleNode("BackendID");
                    if (matchNode != null)
                    {
                        matchId = XmlUtilities.GetAttrValue(matchNode, 0);
                    }
                    if (!string.IsNullOrEmpty(matchId))
                    {
                        oldNode = oldParent.SelectSingleNode(nodeName + "[BackendID/@Value = '" + matchId + "']");
                    }
                }
            }

            return oldNode;
        }

        /// <summary>
        /// Compares a question with its previous version and returns the change, or null if the answer is unchanged.
        /// </summary>
        private static AttributeChange CompareQuestions(XmlNode oldQuestion, XmlNode newQuestion)
        {
            // The visible, locked and displayname children are read from the new question only. A
            // visible value that bool.TryParse cannot read, such as "yes", sets isVisible to
            // false, so the question is skipped. Hidden questions and questions without a display
            // name give null.
            AttributeChange oAttrChange = null;
            bool isLocked = false;
            bool isVisible = true; //Assume true if node doesn't exist
            string questionName = string.Empty;
            string oldValue = string.Empty;
            string newValue = string.Empty;

            XmlNode compareNode = newQuestion.SelectSingleNode("visible");
            if (compareNode != null)
            {
                bool.TryParse(XmlUtilities.GetAttrValue(compareNode, 0), out isVisible);
            }
            //Only compare values if the question is visible
            if (isVisible)
            {
                compareNode = newQuestion.SelectSingleNode("locked");
                if (compareNode != null)
                {
                    bool.TryParse(XmlUtilities.GetAttrValue(compareNode, 0), out isLocked);
                }
                compareNode = newQuestion.SelectSingleNode("displayname");
                if (compareNode != null)
                {
                    questionName = XmlUtilities.GetAttrValue(compareNode, 0);
                }
                // A question without a display name is never reported, since that name becomes the
                // Name of the AttributeChange.
                if (!string.IsNullOrEmpty(questionName))
                {
                    GetMatchingQuestionAnswer(newQuestion, out newValue, oldQuestion, out oldValue);
                    // The comparison ignores case. The editable flag comes from the old question,
                    // so it is false when there is no old partner.
                    if (!newValue.Equals(oldValue, StringComparison.InvariantCultureIgnoreCase))
                    {
                        oAttrChange = new AttributeChange(questionName, oldValue, newValue, QuestionIsEditable(oldQuestion));
                    }
                }
            }
            return oAttrChange;
        }

        /// <summary>
        /// Reports an old question that has no partner in the new document, with the
        /// QuestionNotInCurrentPK text as the new value. Returns null when the old question is
        /// hidden, has no display name or has an empty answer, so unanswered questions that
        /// disappear are not listed.
        /// </summary>
        private static AttributeChange CreateChangeForUnmatchedQuestion(XmlNode oldQuestion)
        {
            AttributeChange oAttrChange = null;
            bool isVisible = true; //Assume true if node doesn't exist
            string questionName = string.Empty;
            string oldValue = string.Empty;

            XmlNode compareNode = oldQuestion.SelectSingleNode("visible");
            if (compareNode != null)
            {
                bool.TryParse(XmlUtilities.GetAttrValue(compareNode, 0), out isVisible);
            }
            //Only compare values if the question is visible
            if (isVisible)
            {
                compareNode = oldQuestion.SelectSingleNode("displayname");
                if (compareNode != null)
                {
                    questionName = XmlUtilities.GetAttrValue(compareNode, 0);
                }
                if (!string.IsNullOrEmpty(questionName))
                {
                    // Uses GetQuestionAnswer rather than GetMatchingQuestionAnswer, because there
                    // is no new question to pair child kinds with.
                    oldValue = GetQuestionAnswer(oldQuestion);
                    if (!string.IsNullOrEmpty(oldValue))
                    {
                        oAttrChange = new AttributeChange(questionName, oldValue, CommonLibraryResources.Strings.QuestionNotInCurrentPK, QuestionIsEditable(oldQuestion));
                    }
                }
            }
            return oAttrChange;
        }

        /// <summary>
        /// Returns the first non-empty value taken from the first attribute of answername,
        /// currentstringvalue, currentfloatvalue, CurrentAnswerDisplayName and value, in that
        /// order, and an empty string when none has one. For example, an empty answername followed
        /// by a currentstringvalue of 36 gives "36". A null question gives the
        /// QuestionNotInPreviousPK text.
        /// </summary>
        private static string GetQuestionAnswer(XmlNode question)
        {
            string oValue = string.Empty;
            if (question != null)
            {
                XmlNode matchingNode = question.SelectSingleNode("answername");
                if (matchingNode != null)
                {
                    oValue = XmlUtilities.GetAttrValue(matchingNode, 0);
                }
                //Only dive deeper if we are missing the AnswerName
                if (string.IsNullOrEmpty(oValue))
                {
                    matchingNode = question.SelectSingleNode("currentstringvalue");
                    if (matchingNode != null)
                    {
                        oValue = XmlUtilities.GetAttrValue(matchingNode, 0);
                    }
                }
                if (string.IsNullOrEmpty(oValue))
                {
                    matchingNode = question.SelectSingleNode("currentfloatvalue");
                    if (matchingNode != null)
                    {
                        oValue = XmlUtilities.GetAttrValue(matchingNode, 0);
                    }
                }
                if (string.IsNullOrEmpty(oValue))
                {
                    matchingNode = question.SelectSingleNode("CurrentAnswerDisplayName");
                    if (matchingNode != null)
                    {
                        oValue = XmlUtilities.GetAttrValue(matchingNode, 0);
                    }
                }
                if (string.IsNullOrEmpty(oValue))
                {
                    matchingNode = question.SelectSingleNode("value");
                    if (matchingNode != null)
                    {
                        oValue = XmlUtilities.GetAttrValue(matchingNode, 0);
                    }
                }
            }
            else
            {
                oValue = CommonLibraryResources.Strings.QuestionNotInPreviousPK;
            }
            return oValue;
        }

        /// <summary>
        /// Unlike GetQuestionAnswer, this picks the first child kind present on both questions and
        /// reads both values from it, even when those values are empty. For example, if the new
        /// question has answername and currentstringvalue but the old one has only
        /// currentstringvalue, both values come from currentstringvalue. Each side falls back to
        /// GetQuestionAnswer only when no kind is shared or either question is null.
        /// </summary>
        private static void GetMatchingQuestionAnswer(XmlNode newQuestion, out string newValue, XmlNode oldQuestion, out string oldValue)
        {
            bool foundMatch = false;
            newValue = string.Empty;
            oldValue = string.Empty;

            if (newQuestion != null && oldQuestion != null)
            {
                XmlNode newNode = newQuestion.SelectSingleNode("answername");
                XmlNode oldNode = oldQuestion.SelectSingleNode("answername");
                if (newNode != null && oldNode != null)
                {
                    newValue = XmlUtilities.GetAttrValue(newNode, 0);
                    oldValue = XmlUtilities.GetAttrValue(oldNode, 0);
                    foundMatch = true;
                }
                if (!foundMatch)
                {
                    newNode = newQuestion.SelectSingleNode("currentstringvalue");
                    oldNode = oldQuestion.SelectSingleNode("currentstringvalue");
                    if (newNode != null && oldNode != null)
                    {
                        newValue = XmlUtilities.GetAttrValue(newNode, 0);
                        oldValue = XmlUtilities.GetAttrValue(oldNode, 0);
                        foundMatch = true;
                    }
                }
                if (!foundMatch)
                {
                    newNode = newQuestion.SelectSingleNode("currentfloatvalue");
                    oldNode = oldQuestion.SelectSingleNode("currentfloatvalue");
                    if (newNode != null && oldNode != null)
                    {
                        newValue = XmlUtilities.GetAttrValue(newNode, 0);
                        oldValue = XmlUtilities.GetAttrValue(oldNode, 0);
                        foundMatch = true;
                    }
                }
                if (!foundMatch)
                {
                    newNode = newQuestion.SelectSingleNode("CurrentAnswerDisplayName");
                    oldNode = oldQuestion.SelectSingleNode("CurrentAnswerDisplayName");
                    if (newNode != null && oldNode != null)
                    {
                        newValue = XmlUtilities.GetAttrValue(newNode, 0);
                        oldValue = XmlUtilities.GetAttrValue(oldNode, 0);
                        foundMatch = true;
                    }
                }
                if (!foundMatch)
                {
                    newNode = newQuestion.SelectSingleNode("value");
                    oldNode = oldQuestion.SelectSingleNode("value");
                    if (newNode != null && oldNode != null)
                    {
                        newValue = XmlUtilities.GetAttrValue(newNode, 0);
                        oldValue = XmlUtilities.GetAttrValue(oldNode, 0);
                        foundMatch = true;
                    }
                }
            }
            if(!foundMatch)
            {
                // On the fallback, a missing new question reads as QuestionNotInCurrentPK and a
                // missing old one as QuestionNotInPreviousPK. A question present on only one side
                // therefore compares unequal unless its own answer equals that text.
                newValue = newQuestion == null ? CommonLibraryResources.Strings.QuestionNotInCurrentPK : GetQuestionAnswer(newQuestion);
                oldValue = oldQuestion == null ? CommonLibraryResources.Strings.QuestionNotInPreviousPK : GetQuestionAnswer(oldQuestion);
            }
        }

        /// <summary>
        /// Editable means visible and not locked, and a null question is not editable. A missing
        /// visible child counts as visible and a missing locked child as unlocked. An unreadable
        /// visible value makes the question not editable, while an unreadable locked value leaves
        /// it editable, because bool.TryParse outputs false on failure. Locked is read only for
        /// visible questions.
        /// </summary>
        private static bool QuestionIsEditable(XmlNode question)
        {
            if (question == null)
            {
                return false;
            }
            bool isVisible = true; //Assume true if node doesn't exist
            bool isLocked = false;

            XmlNode compareNode = question.SelectSingleNode("visible");
            if (compareNode != null)
            {
                bool.TryParse(XmlUtilities.GetAttrValue(compareNode, 0), out isVisible);
            }

            //Only check the lock if the question is visible
            if (isVisible)
            {
                compareNode = question.SelectSingleNode("locked");
                if (compareNode != null)
                {
                    bool.TryParse(XmlUtilities.GetAttrValue(compareNode, 0), out isLocked);
                }
            }
            return isVisible && !isLocked;
        }

        /// <summary>
        /// Grille data is editable when its V child is missing or that child's first attribute
        /// parses as true; a null node or an unreadable value gives false.
        /// </summary>
        private static bool GrilleDataIsEditable(XmlNode dataNode)
        {
            if (dataNode == null)
            {
                return false;
            }
            bool IsVisible = true; //Assume true if node doesn't exist

            XmlNode compareNode = dataNode.SelectSingleNode("V");
            if (compareNode != null)
            {
                bool.TryParse(XmlUtilities.GetAttrValue(compareNode, 0), out IsVisible);
            }

            return IsVisible;
        }

        /// <summary>
        /// Uses the text of the f child when it is non-empty, otherwise the text of s, otherwise an
        /// empty string. These read InnerText, unlike the question helpers, which read attributes.
        /// A null node gives the QuestionNotInPreviousPK text.
        /// </summary>
        private static string GetGrilleDataAnswer(XmlNode oGrilleData)
        {
            string oValue = string.Empty;
            if (oGrilleData != null)
            {
                XmlNode matchingNode = oGrilleData.SelectSingleNode("f");

                // An f child with empty text falls through to s, so an entry with an empty f and
                // an s of 2 answers "2".
                if (matchingNode != null && !string.IsNullOrEmpty(matchingNode.InnerText))
                {
                    oValue = matchingNode.InnerText;
                }
                else 
                {
                    matchingNode = oGrilleData.SelectSingleNode("s");
                    if (matchingNode != null && !string.IsNullOrEmpty(matchingNode.InnerText))
                    {
                        oValue = matchingNode.InnerText;
                    }
                }
            }
            else
            {
                oValue = CommonLibraryResources.Strings.QuestionNotInPreviousPK;
            }
            return oValue;
        }
    }
    
}

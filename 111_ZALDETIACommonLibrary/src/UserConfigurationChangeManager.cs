/*
 * Keeps two sets of user configuration changes, each split by workflow flag: live trackers that
 * record edits as they arrive, and suggested change lists that hold finished results. The expected
 * order is InitializeTrackingWorkflows to create the trackers, StartTracking, then
 * AddToTrackingList for each edit, and finally FinishAndProcessTracking, which merges each
 * finished tracker into its suggested list and resets the tracker. Every public operation takes a
 * flag value and applies to each dictionary key whose bits all appear in it; the parameterless
 * overloads pass All. Both dictionaries can be saved and restored as XML or through the binary
 * writer and reader.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Linq.Expressions;
    using System.Text;
    using System.Xml;

    #region class UserConfigurationChangeManager
    /// <summary>
    /// Holds two dictionaries keyed by workflow flag; keys are never None, because every path that
    /// adds an entry filters None out.
    /// </summary>
    public class UserConfigurationChangeManager : WELLERIABinarySerialization
    {
        #region core handling

        #region constants
        /// <summary>
        /// Written first in the binary stream and compared on load, so raising it makes previously
        /// written binary data fail to load.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region constructor
        /// <summary>
        /// Both dictionaries start empty, so every tracking call does nothing until
        /// InitializeTrackingWorkflows or a load adds entries.
        /// </summary>
        public UserConfigurationChangeManager()
        {
            this.SuggestedChanges = new Dictionary<UserConfigurationChangeWorkflows, UserConfigurationChangeList>();
            this.TrackedChanges = new Dictionary<UserConfigurationChangeWorkflows, UserConfigurationTracker>();
        }
        #endregion

        #region properties

        /// <summary>
        /// Manages the approved changes (including ones OOTB changes)
        /// </summary>
        private Dictionary<UserConfigurationChangeWorkflows, UserConfigurationChangeList> SuggestedChanges { get; set; }

        /// <summary>
        /// Manages the user-selectable brand edits selected in the configuration dialog box
        /// </summary>
        private Dictionary<UserConfigurationChangeWorkflows, UserConfigurationTracker> TrackedChanges { get; set; }
        #endregion

        #endregion

        #region setup

        /// <summary>
        /// Creates one tracker for each defined enum value, combined values included, whose bits
        /// all appear in the argument. Dictionary.Add throws on a key already present, so calling
        /// this twice with overlapping flags fails.
        /// </summary>
        public void InitializeTrackingWorkflows(UserConfigurationChangeWorkflows trackingWorkflows)
        {
            foreach (UserConfigurationChangeWorkflows trackingWorkflow in Enum.GetValues(typeof(UserConfigurationChangeWorkflows)))
            {
                // None is skipped because HasFlag with a zero value is always true and would
                // otherwise add a None tracker.
                if ((trackingWorkflow != UserConfigurationChangeWorkflows.None) && trackingWorkflows.HasFlag(trackingWorkflow))
                {
                    this.TrackedChanges.Add(trackingWorkflow, new UserConfigurationTracker(trackingWorkflow));
                }
            }
        }
        #endregion

        #region tracking modification
        /// <summary>
        /// Sums the item counts of every tracker whose key lies within the given flags; if no key
        /// matches, the result is 0.
        /// </summary>
        public int TrackedChangesCount(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            int iCount = 0;

            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                // HasFlag checks that all bits of the key are set in the argument, so a request
                // for All matches every key, while a single flag does not match a key that
                // combines several flags.
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    iCount += TrackedChanges[changeItem].Count;
                }
            }             

            return iCount;
        }

        /// <summary>
        /// The state queries below combine trackers with OR: they return true if any matching
        /// tracker reports the state, and false when no tracker matches.
        /// </summary>
        public bool TrackingIsStarted(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            bool bSuccess = false;

            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    bSuccess |= TrackedChanges[changeItem].TrackingStarted; 
                }
            }

            return bSuccess;
        }

        public bool TrackingIsPaused(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            bool bSuccess = false;

            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    bSuccess |= TrackedChanges[changeItem].TrackingPaused; 
                }
            }

            return bSuccess;
        }

        public bool TrackingIsFinished(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            bool bSuccess = false;

            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    bSuccess |= TrackedChanges[changeItem].TrackingFinished; 
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// Asks about every tracker, because All contains the bits of every key.
        /// </summary>
        public bool TrackingIsActive()
        {
            return TrackingIsActive(UserConfigurationChangeWorkflows.All);
        }

        public bool TrackingIsActive(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            bool bSuccess = false;

            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    bSuccess |= TrackedChanges[changeItem].TrackingIsActive; 
                }
            }         

            return bSuccess;
        }

        public void FinishAndProcessTracking()
        {
            FinishAndProcessTracking(UserConfigurationChangeWorkflows.All);
        }

        /// <summary>
        /// Works only on trackers, not on suggested lists; a tracker that still does not report
        /// finished after FinishTracking is left as it is and is not merged.
        /// </summary>
        public void FinishAndProcessTracking(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    TrackedChanges[changeItem].FinishTracking();
                    // Merging only after the tracker confirms it is finished means the merge works
                    // on a complete change set.
                    if (TrackedChanges[changeItem].TrackingFinished)
                    {
                        // The tracker is passed as a UserConfigurationChangeList and merged before
                        // being reset; resetting it first would merge an emptied list.
                        MergeTrackedChangesIntoSuggestedChanges(changeItem, TrackedChanges[changeItem]);
                        TrackedChanges[changeItem].ResetTracking();
                    }
                }
            }
        }

        /// <summary>
        /// Creates the suggested list for this workflow on first use, so merges from later tracking
        /// sessions add to the same list.
        /// </summary>
        private void MergeTrackedChangesIntoSuggestedChanges(UserConfigurationChangeWorkflows trackingWorkflow, UserConfigurationChangeList trackedChanges)
        {
            // Create our holder for suggested changes if it didn't already exist
            if (!this.SuggestedChanges.ContainsKey(trackingWorkflow))
            {
                this.SuggestedChanges.Add(trackingWorkflow, new UserConfigurationChangeList(trackingWorkflow));
            }

            // Merge from this tracked changeset into those
            this.SuggestedChanges[trackingWorkflow].MergeWith(trackedChanges, false);
        }

        public void PauseTracking()
        {
            PauseTracking(UserConfigurationChangeWorkflows.All);
        }

        /// <summary>
        /// Pause, resume, start, reset, cancel and clear below each pass the call to every tracker
        /// whose key lies within the flags, and do nothing for trackers that do not match.
        /// </summary>
        public void PauseTracking(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    TrackedChanges[changeItem].PauseTracking();
                }
            }
        }

        public void ResumeTracking()
        {
            ResumeTracking(UserConfigurationChangeWorkflows.All);
        }

        public void ResumeTracking(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    TrackedChanges[changeItem].ResumeTracking();
                }
            }
        }

        public void StartTracking()
        {
            StartTracking(UserConfigurationChangeWorkflows.All);
        }

        public void StartTracking(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    TrackedChanges[changeItem].StartTracking();
                }
            }
        }

        public void ResetTracking()
        {
            ResetTracking(UserConfigurationChangeWorkflows.All);
        }

        /// <summary>
        /// Resets only the trackers; suggested lists already merged are left unchanged.
        /// </summary>
        public void ResetTracking(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    TrackedChanges[changeItem].ResetTracking();
                }
            }
        }

        public void CancelTracking()
        {
            CancelTracking(UserConfigurationChangeWorkflows.All);
        }

        public void CancelTracking(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    TrackedChanges[changeItem].CancelTracking();
                }
            }
        }

        public void ClearTracking()
        {
            ClearTracking(UserConfigurationChangeWorkflows.All);
        }
        
        public void ClearTracking(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    TrackedChanges[changeItem].ClearTracking();
                }
            }
        }
        #endregion

        #region changes access
        public bool HasTrackedChanges()
        {
            return HasTrackedChanges(UserConfigurationChangeWorkflows.All);
        }

        /// <summary>
        /// Returns true at the first matching tracker that holds at least one item, so checking
        /// stops early.
        /// </summary>
        public bool HasTrackedChanges(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem) && (TrackedChanges[changeItem].Count > 0))
                {
                    return true;
                }
            }
            return false;
        }
        
        public bool HasSuggestedChanges()
        {
            return HasSuggestedChanges(UserConfigurationChangeWorkflows.All);
        }

        /// <summary>
        /// With no brandFilter this is true when any matching list is non-empty. With brandFilter 7
        /// it is true only if some matching list holds a change whose BrandID is 7.
        /// </summary>
        public bool HasSuggestedChanges(UserConfigurationChangeWorkflows trackingWorkflow, int? brandFilter = null)
        {
            bool bChangesFound = false;
            foreach (UserConfigurationChangeWorkflows changeItem in SuggestedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem) && (SuggestedChanges[changeItem].Count > 0))
                {
                    // The flag is reassigned on each matching list, but the break below stops the
                    // loop as soon as it becomes true, so a later list cannot reset it to false.
                    if (brandFilter != null)
                    {
                        bChangesFound = SuggestedChanges[changeItem].Exists(change => change.BrandID == brandFilter.Value);
                    }
                    else
                    {
                        bChangesFound = true;
                    }
                }
                if (bChangesFound)
                {
                    break;
                }
            }

            return bChangesFound;
        }
        
        /// <summary>
        /// Returns only the first matching list in the dictionary's enumeration order, or null when
        /// no key matches; other matching lists are not combined with it.
        /// </summary>
        public UserConfigurationChangeList GetSuggestedChanges(UserConfigurationChangeWorkflows trackingWorkflow)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in SuggestedChanges.Keys)
            {
                if (trackingWorkflow.HasFlag(changeItem))
                {
                    return this.SuggestedChanges[changeItem];
                }
            }

            return null;
        }
        
        /// <summary>
        /// Stores the given list by reference under its own SupportedWorkflows, replacing any list
        /// already held for that key. A null list, or one whose workflow is None, is ignored.
        /// </summary>
        public void InitializeSuggestedChanges(UserConfigurationChangeList suggestedChanges)
        {
            if ((suggestedChanges != null)
                && suggestedChanges.SupportedWorkflows != UserConfigurationChangeWorkflows.None)
            {
                this.SuggestedChanges[suggestedChanges.SupportedWorkflows] = suggestedChanges;
            }
        }

        /// <summary>
        /// Records one edit in every matching tracker that is currently active; trackers that are
        /// paused, not started or finished do not receive it, and the call is dropped silently.
        /// </summary>
        public void AddToTrackingList(UserConfigurationChangeWorkflows trackingWorkflow, int brandID, string originalAnswer, string answer, string question, string questionGroupName, string helpImage, int changeTypeOrder, int questionGroupOrder, int questionOrder, string tag, bool isProductSelection)
        {
            foreach (UserConfigurationChangeWorkflows changeItem in TrackedChanges.Keys)
            {
                // Checking TrackingIsActive here is what makes pausing effective: while paused,
                // edits are not added to that tracker.
                if (trackingWorkflow.HasFlag(changeItem) && TrackedChanges[changeItem].TrackingIsActive)
                {
                    TrackedChanges[changeItem].AddOrUpdateItem(brandID, originalAnswer, answer, question, questionGroupName, helpImage, changeTypeOrder, questionGroupOrder, questionOrder, tag, isProductSelection, true);
                }
            }
        }
        #endregion

        #region serialization
        /// <summary>
        /// Produces a root element named after this class, with optional TrackedChanges and
        /// SuggestedChanges wrappers whose child elements are written by each item's own
        /// serializer.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement(nameof(UserConfigurationChangeManager));

                // A wrapper element is written only when its dictionary is non-empty, so an empty
                // manager serializes to the bare root element.
                if (this.TrackedChanges.Count > 0)
                {
                    writer.WriteStartElement("TrackedChanges");
                    foreach (KeyValuePair<UserConfigurationChangeWorkflows, UserConfigurationTracker> kp in TrackedChanges)
                    {
                        kp.Value.GetSerialization(writer);
                    }
                    writer.WriteEndElement();
                }

                if (this.SuggestedChanges.Count > 0)
                {
                    writer.WriteStartElement("SuggestedChanges");
                    foreach (KeyValuePair<UserConfigurationChangeWorkflows, UserConfigurationChangeList> kp in SuggestedChanges)
                    {
                        kp.Value.GetSerialization(writer);
                    }
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            return sb.ToString();
        }
        
        /// <summary>
        /// A null or empty string leaves the current state untouched rather than clearing it.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            if (!string.IsNullOrEmpty(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);
                this.LoadSerialization(doc.DocumentElement);
            }
        }

        /// <summary>
        /// Rebuilds both dictionaries from the root element's children. Elements with other names
        /// are ignored, and a null node returns before anything is cleared.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }

            // Clearing first means the loaded XML replaces the current state instead of being
            // added to it.
            this.TrackedChanges.Clear();
            this.SuggestedChanges.Clear();
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "TrackedChanges":
                            foreach (XmlNode childNode in node.ChildNodes)
                            {
                                // Only child elements named after the item type are read; text,
                                // comments and other elements inside the wrapper are skipped.
                                if (childNode.NodeType == XmlNodeType.Element && childNode.Name == nameof(UserConfigurationTracker))
                                {
                                    UserConfigurationTracker tracker = new UserConfigurationTracker();
                                    tracker.LoadSerialization(childNode);
                                    // Items that load with a None workflow are dropped. Two items
                                    // with the same workflow make Add throw and leave the manager
                                    // only partly loaded.
                                    if (tracker.SupportedWorkflows != UserConfigurationChangeWorkflows.None)
                                    {
                                        this.TrackedChanges.Add(tracker.SupportedWorkflows, tracker);
                                    }
                                }
                            }
                            break;
                        case "SuggestedChanges":
                            foreach (XmlNode childNode in node.ChildNodes)
                            {
                                if (childNode.NodeType == XmlNodeType.Element && childNode.Name == nameof(UserConfigurationChangeList))
                                {
                                    UserConfigurationChangeList changeList = new UserConfigurationChangeList();
                                    changeList.LoadSerialization(childNode);
                                    if (changeList.SupportedWorkflows != UserConfigurationChangeWorkflows.None)
                                    {
                                        this.SuggestedChanges.Add(changeList.SupportedWorkflows, changeList);
                                    }
                                }
                            }
                            break;
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// Layout is the version, then the tracker count followed by each tracker, then the
        /// suggested-list count followed by each list; LoadBinarySerialization reads the fields in
        /// exactly this order.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool calledFromParent)
        {
            // The version goes first so the loader can reject a stream before reading any entries.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(this.TrackedChanges.Count);
            foreach (KeyValuePair<UserConfigurationChangeWorkflows, UserConfigurationTracker> kp in TrackedChanges)
            {
                kp.Value.GetBinarySerialization(writer);
            }

            // Counts are written before the items so the reader knows how many entries to read,
            // since the items themselves carry no terminator.
            writer.WriteOptimized(this.SuggestedChanges.Count);
            foreach (KeyValuePair<UserConfigurationChangeWorkflows, UserConfigurationChangeList> kp in SuggestedChanges)
            {
                kp.Value.GetBinarySerialization(writer);
            }

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, calledFromParent);
        }

        /// <summary>
        /// Entries are added to whatever the dictionaries already hold, and nothing is cleared
        /// first; a workflow already present makes Add throw.
        /// </summary>
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool calledFromParent)
        {
            int iVersion = reader.ReadOptimizedInt16();

            // A stream written with a different version number throws before any entries are read,
            // so the dictionaries stay unchanged.
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            int iEntries = reader.ReadOptimizedInt32();
            for (int iEntry = 0; iEntry < iEntries; iEntry++)
            {
                UserConfigurationTracker tracker = new UserConfigurationTracker();
                tracker.LoadBinarySerialization(reader);
                // Each entry is read in full even when its workflow is None and it is then
                // dropped, which keeps the reader positioned correctly for the entries that
                // follow.
                if (tracker.SupportedWorkflows != UserConfigurationChangeWorkflows.None)
                {
                    this.TrackedChanges.Add(tracker.SupportedWorkflows, tracker);
                }
            }

            iEntries = reader.ReadOptimizedInt32();
            for (int iEntry = 0; iEntry < iEntries; iEntry++)
            {
                UserConfigurationChangeList changeList = new UserConfigurationChangeList();
                changeList.LoadBinarySerialization(reader);
                if (changeList.SupportedWorkflows != UserConfigurationChangeWorkflows.None)
                {
                    this.SuggestedChanges.Add(changeList.SupportedWorkflows, changeList);
                }
            }

            // The reader is closed only when this object was read on its own; when it is nested
            // inside a parent's stream, the reader stays open so the parent can continue reading.
            if (!calledFromParent)
            {
                reader.Close();
            }
        }

    }
    #endregion
}

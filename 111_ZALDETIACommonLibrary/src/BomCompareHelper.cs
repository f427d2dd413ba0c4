/*
 * Compares two serialized line bills of materials and collects each detected change as a
 * PKTestingBOMCompareDifference. It also hashes one line's BOM XML in a canonical form.
 * CompareBOMs parses both inputs and pairs lines by ID, then descends through common and window
 * assemblies, nested sub-assemblies, parts and instructions; at each level it pairs items from
 * both sides and reports removals, additions and changed fields. A single HashSet is passed down
 * through every call as the only shared state, so equal differences found in different places
 * collapse into one member. Each level pairs twice: first against second for removals and changes,
 * then second against first for additions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using WeltaRia.WebCommon.Encryption;

namespace ZALDETIA.CommonLibrary
{
    public static class  BomCompareHelper
    {                

        /// <summary>
        /// Treats the first string as the previous state and the second as the current one, so
        /// property changes carry the first value as PreviousValue and the second as CurrentValue.
        /// Lines are paired by LineItemID. Paired lines are compared in depth, and an unpaired line
        /// on either side becomes a removed or added entry. A new set is built and returned on
        /// every call.
        /// </summary>
        public static HashSet<PKTestingBOMCompareDifference> CompareBOMs(string firstBOMstring, string secondBOMstring)
        {
            HashSet<PKTestingBOMCompareDifference> diffs = new HashSet<PKTestingBOMCompareDifference>();
            // Both strings go through the same parser, and each resulting wrapper stands for one
            // line item that the loops below pair by its LineItemID.
            List<MultilevelBomWrapper> firstBOMs = MultilevelBom.GetMultilevelBillOfMaterialsForLine(firstBOMstring);
            List<MultilevelBomWrapper> secondBOMs   = MultilevelBom.GetMultilevelBillOfMaterialsForLine(secondBOMstring);
            foreach (MultilevelBomWrapper firstBOM in firstBOMs)
            {
                // This is a linear search per first-side line. If the second list repeats a line
                // ID, only the first wrapper with that ID is ever compared.
                MultilevelBomWrapper secondBOM = FindBOMForLine(secondBOMs, firstBOM.LineItemID);
                if (secondBOM != null)
                {
                    CompareBOMWrapper(firstBOM, secondBOM, diffs);
                }
                else
                {
                    // The entry carries no line ID and every other field is null, so by
                    // PKTestingBOMCompareDifference.Equals each removed line yields an equal value
                    // and the set holds at most one LineItemRemoved entry however many lines went
                    // missing.
                    diffs.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.LineItemRemoved, false, null, null, null, null, null, null,null));
                }
            }
            // Check to see if new lines where added second
            foreach (MultilevelBomWrapper secondBOM in secondBOMs)
            {
                // A second-side line with no first-side match counts as added. As with removals,
                // several added lines give a single LineItemAdded entry. Lines present on both
                // sides were already compared in the first loop and are not revisited.
                if (FindBOMForLine(firstBOMs, secondBOM.LineItemID) == null)
                {
                    diffs.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.LineItemAdded, false , null, null, null, null, null, null, null));
                }
            }
            return diffs;
        }

        /// <summary>
        /// Produces a text hash of one line's BOM XML after reducing it to a canonical form, and
        /// reports through hashSize the character length of the string actually hashed. Empty or
        /// whitespace input, a root without a Multi attribute, or a Multi value that is not a
        /// boolean each return an empty string with hashSize 0. HashCodeTypeVersion is passed
        /// unchanged to the hashing call.
        /// </summary>
        public static string CalculateHashForLineBom(string bomXml, out int hashSize, WeltaRia.WebCommon.QuoteHashCodeTypeVersion HashCodeTypeVersion)
        {
            // Holds the BOM XML to hash; either the Multi single bom or cannonical representation of a multi bom
            string bomXmlToHash = bomXml;
            string hashCode = string.Empty;
            // This is assigned before any early return because an out parameter must be set on
            // every path, so callers see 0 on each early exit.
            hashSize = 0;
            // If the BOM XML is empty string,early exit with default value
            if (string.IsNullOrWhiteSpace(bomXml))
            {
                return hashCode;
            }
            // Load the XML
            XmlDocument xmlDoc = new XmlDocument();
            // LoadXml throws XmlException on malformed input. There is no catch here, so such
            // input reaches the caller as an exception rather than as an empty hash.
            xmlDoc.LoadXml(bomXml);

            // Get the root node; which holds Multi attribute
            XmlNode root = xmlDoc.DocumentElement;
            // If the node is not a BOM node, return default hash code
            if (root.Attributes["Multi"] == null)
            {
                return hashCode;
            }
            // bool.TryParse accepts true or false in any letter case with surrounding whitespace,
            // so "True" parses, while "1" or "yes" fall through to the empty-hash return below.
            bool isMulti;
            // If the node attribute cannot be parsed as valid boolean, return default hash code
            if (!bool.TryParse(root.Attributes["Multi"].Value, out isMulti))
            {
                return hashCode;
            }
            // If the node is a multi BOM, get the canninical representation of BOM
            // else, remove atttributes from the BOM and create the cannonical BOM XMl
            if (isMulti)
            {
                List<MultilevelBomWrapper> bomWrappers = MultilevelBom.GetMultilevelBillOfMaterialsForLine(bomXml);
                // The input is parsed again here by the multilevel parser. If that returns null or
                // an empty list, bomXmlToHash keeps the raw input and the unmodified XML is
                // hashed.
                if (bomWrappers != null && bomWrappers.Count > 0)
                {
                    // The Multi BOM is the First
                    bomXmlToHash = bomWrappers.First().GenerateBomXml(true);
                }
            }
            else
            {
                // Only the root element's attributes are removed, Multi included; attributes on
                // child elements stay. Two single BOMs whose XML differs only in root attributes,
                // such as Multi="false" against Multi="False", therefore give the same hash.
                root.Attributes.RemoveAll();
                bomXmlToHash = xmlDoc.OuterXml;
            }
            // Set the size of teh BOM string to be hashed and calculate the MD5 hash
            hashSize = bomXmlToHash.Length;
            // hashSize counts the UTF-16 characters of the canonical string, not bytes. It can
            // therefore differ from the raw input's length when root attributes were stripped or
            // the multi BOM was regenerated.
            hashCode = Hash.CalculateQuoteHashAsText(bomXmlToHash, ParadigmPlus.WebCommon.QuoteHashCodeType.MD5_Cannonical_BOM_XML, HashCodeTypeVersion);
            return hashCode;
        }

        /// <summary>
        /// Compares one paired line: first the Multi flag, then common assemblies with isCommon
        /// true, then window assemblies with isCommon false. The flag is carried into every
        /// difference below, so each entry tells which part of the line it came from. Windows are
        /// paired by windowValue. A window missing on one side is reported once as removed or
        /// added, without descending into its assemblies.
        /// </summary>
        private static void CompareBOMWrapper(MultilevelBomWrapper firstBOM, MultilevelBomWrapper secondBOM,
            HashSet<PKTestingBOMCompareDifference> bomDifferences)
        {
            // The flag is reassigned to false after the common pass, and the same variable feeds
            // both passes, so the common comparison must run before the window comparisons.
            bool isCommon = true; // Cmmon Assemblies for the line under comparison
            // Check the Multi value for the Main categories
            if (firstBOM.Multi != secondBOM.Multi)
            {
                // The entry leaves the assembly, part and instruction fields empty, so it
                // describes the line as a whole. The values are the flags' ToString forms, such as
                // True and False.
                bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.LineItemPropertyChanged, false, null, null, null, null, "Multi", firstBOM.Multi.ToString(), secondBOM.Multi.ToString()));
            }

            // Compare the common assemblies
            CompareMultiLevelBOMList(firstBOM.CommonAssemblies, secondBOM.CommonAssemblies, isCommon, bomDifferences);
            isCommon = false; // BOM lines in Window; will not be in comon for the line
            // A null or empty WindowAssemblies on the first side skips this loop. In that case the
            // next block reports every second-side window as added, because
            // FindAssembliesInWindows returns null for a null list.
            if (firstBOM.WindowAssemblies != null && firstBOM.WindowAssemblies.Count > 0)
            {
                foreach (MultilevelBomList firstBomWindow in firstBOM.WindowAssemblies)
                {
                    // Window values are matched with ordinal, case-sensitive equality, unlike line
                    // IDs, so A and a count as different windows.
                    MultilevelBomList secondBomWindow = FindAssembliesInWindows(secondBOM.WindowAssemblies, firstBomWindow.windowValue);
                    if (secondBomWindow != null)
                    {
                        CompareMultiLevelBOMList(firstBomWindow, secondBomWindow, isCommon, bomDifferences);
                    }
                    else
                    {
                        // Like line removals, this entry names no window, so several removed
                        // windows, even across different lines, reduce to one set member.
                        bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.WindowRemoved, isCommon, null, null, null, null, null, null,null));
                    }
                }
            }
            //we need to check for windows that might have been added
            if (secondBOM.WindowAssemblies != null && secondBOM.WindowAssemblies.Count > 0)
            {
                // Windows present on both sides were compared above, so this pass only reports
                // second-side windows that have no first-side counterpart.
                foreach (MultilevelBomList secondBomWindow in secondBOM.WindowAssemblies)
                {
                    MultilevelBomList firstBomWindow = FindAssembliesInWindows(firstBOM.WindowAssemblies, secondBomWindow.windowValue);
                    if (firstBomWindow == null)
                    {
                        bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.WindowAdded, isCommon, null, null, null, null, null, null, null));
                    }
                }
            }            
        }

        /// <summary>
        /// Pairs the top-level assemblies of two lists and recurses into each pair through
        /// CompareMultiLevelBOM with an empty parent path. Assemblies are keyed by name,
        /// description and reference ID plus an occurrence index, so repeated identical assemblies
        /// are looked up by position instead of all resolving to the first. Unpaired first-side
        /// assemblies are reported as removed and unpaired second-side ones as added.
        /// </summary>
        private static void CompareMultiLevelBOMList(MultilevelBomList firstBOMList, MultilevelBomList secondBOMList, bool isCommon,
                    HashSet<PKTestingBOMCompareDifference> bomDifferences)
        {
            // Maps each base key, built with index 0, to the highest occurrence index seen so far
            // in this list. It is replaced with an empty dictionary before the second pass, so
            // each side is counted on its own.
            Dictionary<string, int> assemblyNameRefCount = new Dictionary<string, int>();
            foreach (MultilevelBom firstBOM in firstBOMList)
            {
                MultilevelBom secondBOM = null;
                if (secondBOMList != null)
                {
                    int refCount = 0;
                    string key = MultilevelBomList.GetKeyForNameAndDescription(firstBOM.Name, firstBOM.Description, firstBOM.ReferenceID, refCount);
                    // Trace for three assemblies with equal name, description and reference ID:
                    // the first misses, is stored with 0 and keeps the index-0 key. The second
                    // finds 0, stores 1 and rebuilds the key with 1. The third finds 1, stores 2
                    // and uses index 2. On a miss TryGetValue writes 0 into refCount, which is why
                    // Add stores 0.
                    if (assemblyNameRefCount.TryGetValue(key, out refCount))
                    {
                        assemblyNameRefCount[key] = ++refCount;
                    }
                    else
                    {
                        assemblyNameRefCount.Add(key, refCount);
                    }
                    if (refCount > 0)
                    {
                        key = MultilevelBomList.GetKeyForNameAndDescription(firstBOM.Name, firstBOM.Description, firstBOM.ReferenceID, refCount);
                    }
                    // The counterpart is looked up with the indexed key built above. When
                    // GetAssemblyByKey yields null, the assembly is reported as removed below.
                    secondBOM = secondBOMList.GetAssemblyByKey(key);
                }
                if (secondBOM != null)
                {
                    string parentAssemblyName = string.Empty;
                    // Top-level assemblies start with an empty parent path, which
                    // CompareMultiLevelBOM extends as it descends.
                    CompareMultiLevelBOM(firstBOM, secondBOM, isCommon, parentAssemblyName, bomDifferences);
                }
                else
                {                    
                    // The entry records the assembly name with a null parent path, which marks it
                    // as top-level. isCommon tells whether it came from the common list or a
                    // window list.
                    bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.AssemblyRemoved, isCommon, null, firstBOM.Name, null, null, null, null,null));
                }
            }
            // New assemblies may be added in the new BOM;check for those
            assemblyNameRefCount = new Dictionary<string, int>();
            // Applies the same occurrence counting to the second list, looked up in the first.
            // Only additions come out of this pass, because matched pairs were already compared.
            foreach (MultilevelBom secondBOM in secondBOMList)
            {
                MultilevelBom firstBOM = null;
                if (firstBOMList != null)
                {
                    int refCount = 0;
                    string key = MultilevelBomList.GetKeyForNameAndDescription(secondBOM.Name, secondBOM.Description, secondBOM.ReferenceID, refCount);
                    if (assemblyNameRefCount.TryGetValue(key, out refCount))
                    {
                        assemblyNameRefCount[key] = ++refCount;
                    }
                    else
                    {
                        assemblyNameRefCount.Add(key, refCount);
                    }
                    if (refCount > 0)
                    {
                        key = MultilevelBomList.GetKeyForNameAndDescription(secondBOM.Name, secondBOM.Description, secondBOM.ReferenceID, refCount);
                    }
                    firstBOM = firstBOMList.GetAssemblyByKey(key);
                }
                if (firstBOM == null)
                {
                    bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.AssemblyAdded, isCommon, null, secondBOM.Name, null, null, null, null, null));
                }
            }
        }

        /// <summary>
        /// Compares one matched assembly pair and recurses into its sub-assemblies, in this order:
        /// its own properties, its assembly-level instructions (part name null), its parts, then
        /// its child assemblies. Properties, instructions and parts are reported with the incoming
        /// parent path plus this assembly's name in a separate field. Children receive a path
        /// ending in this assembly's name, joined with a pipe. Example: Frame containing Sash
        /// containing Glass gives Glass the path Frame|Sash.
        /// </summary>
        private static void CompareMultiLevelBOM(MultilevelBom firstBOM, MultilevelBom secondBOM, bool isCommon, string parentAssemblyName,
                                                    HashSet<PKTestingBOMCompareDifference> bomDifferences)
        {
            //Compare the MultilevelBOM properties (not the BOMs itself)
            CompareMultiLevelBOMProperties(firstBOM, secondBOM, isCommon, parentAssemblyName, bomDifferences);
            // Compare Assembly Instructions
            CompareMultiLevelBOMInstructions(firstBOM.Instructions, secondBOM.Instructions, isCommon,
                                                  parentAssemblyName, firstBOM.Name, null, bomDifferences);
            // Compare parts
            CompareMultiLevelBOMParts(firstBOM.Parts, secondBOM.Parts, isCommon, parentAssemblyName, firstBOM.Name, bomDifferences);
            // Set parent assemblyText
            if (!string.IsNullOrEmpty(parentAssemblyName))
            {
                // The separator is added only when a path already exists, so a top-level assembly
                // Frame yields Frame rather than |Frame.
                parentAssemblyName += @"|";
            }
            // parentAssemblyName is passed by value, so each child gets its own copy and a sibling
            // visited after a deeper subtree sees only the path of its own parent.
            parentAssemblyName += firstBOM.Name;

            // These occurrence counters are fresh for this assembly's children and local to each
            // recursive call, so equal names under different parents are counted independently.
            Dictionary<string, int> assemblyNameRefCount = new Dictionary<string, int>();
            if (firstBOM.Count > 0)
            {
                foreach (MultilevelBom firstBOMsub in firstBOM)
                {
                    bool isProcessed = false;
                    // When the second assembly has no children, no lookup is made and every child
                    // of the first is reported as removed.
                    if (secondBOM.Count > 0)
                    {
                        MultilevelBom secondBOMsub = null;
                        if (secondBOM != null)
                        {
                            int refCount = 0;
                            string key = MultilevelBomList.GetKeyForNameAndDescription(firstBOMsub.Name, firstBOMsub.Description, firstBOMsub.ReferenceID, refCount); // There could be multiple assemblies with same name
                            if (assemblyNameRefCount.TryGetValue(key, out refCount))
                            {
                                assemblyNameRefCount[key] = ++refCount;
                            }
                            else
                            {
                                assemblyNameRefCount.Add(key, refCount);
                            }
                            if (refCount > 0)
                            {
                                key = MultilevelBomList.GetKeyForNameAndDescription(firstBOMsub.Name, firstBOMsub.Description, firstBOMsub.ReferenceID, refCount);
                            }
                            // Uses the same indexed-key scheme as CompareMultiLevelBOMList, here
                            // scoped to this assembly's direct children.
                            secondBOMsub = secondBOM.GetAssemblyByKey(key);
                        }
                        if (secondBOMsub != null)
                        {
                            // Recursion goes as deep as the nesting of matched assemblies, one
                            // call per level.
                            CompareMultiLevelBOM(firstBOMsub, secondBOMsub, isCommon, parentAssemblyName, bomDifferences);
                            isProcessed = true;
                        }
                    }
                    if (!isProcessed)
                    {
                        // Here the parent path already includes the current assembly, so a removed
                        // child Glass under Sash inside Frame is recorded with parent Frame|Sash
                        // and assembly Glass.
                        bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.AssemblyRemoved, isCommon, parentAssemblyName, firstBOMsub.Name, null, null, null, null,null));
                    }
                }
            }
            // Process new assemblis that might have been added at the top level assembly
            assemblyNameRefCount = new Dictionary<string, int>();
            // Reports second-side children with no first-side match under the same extended path.
            // Children found on both sides were handled by the recursion above.
            if (secondBOM.Count > 0)
            {
                foreach (MultilevelBom secondBOMsub in secondBOM)
                {
                    MultilevelBom firstBOMsub = null;
                    if (firstBOM != null)
                    {
                        int refCount = 0;
                        string key = MultilevelBomList.GetKeyForNameAndDescription(secondBOMsub.Name, secondBOMsub.Description, secondBOMsub.ReferenceID, refCount); // There could be multiple assemblies with same name
                        if (assemblyNameRefCount.TryGetValue(key, out refCount))
                        {
                            assemblyNameRefCount[key] = ++refCount;
                        }
                        else
                        {
                            assemblyNameRefCount.Add(key, refCount);
                        }
                        if (refCount > 0)
                        {
                            key = MultilevelBomList.GetKeyForNameAndDescription(secondBOMsub.Name, secondBOMsub.Description, secondBOMsub.ReferenceID, refCount);
                        }
                        firstBOMsub = firstBOM.GetAssemblyByKey(key);
                    }
                    if (firstBOMsub == null)
                    {
                        bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.AssemblyAdded, isCommon, parentAssemblyName, secondBOMsub.Name, null, null, null, null,null));
                    }
                }
            }
        }

        /// <summary>
        /// Pairs the parts of one assembly, keyed by part ID and description plus an occurrence
        /// index in the same way as assemblies, and compares each pair field by field. A null list
        /// on either side acts as empty. If the second list is null every first part is removed, if
        /// the first is null every second part is added, and two null lists report nothing.
        /// </summary>
        private static void CompareMultiLevelBOMParts(MultilevelBomPartList firstParts, MultilevelBomPartList secondParts,bool isCommon,
            string parentAssemblyName ,string assemblyName, HashSet<PKTestingBOMCompareDifference> bomDifferences )
        {
            Dictionary<string, int> partRefCountDictionary = new Dictionary<string, int>();
            if (firstParts != null)
            {
                foreach (MultilevelBomPart firstPart in firstParts)
                {
                    MultilevelBomPart secondPart = null;
                    if (secondParts != null)
                    {
                        int refCount = 0;
                        // Two parts with the same ID and description in one assembly are looked up
                        // under indexes 0 and 1, rather than both under the first key.
                        string key = MultilevelBomPartList.GetKeyForIDAndDescription(firstPart.ID, firstPart.Description, refCount); // There could be multiple part in the same SKU     
                        if (partRefCountDictionary.TryGetValue(key, out refCount))
                        {
                            partRefCountDictionary[key] = ++refCount;
                        }
                        else
                        {
                            partRefCountDictionary.Add(key, refCount);
                        }
                        if (refCount > 0)
                        {
                            key = MultilevelBomPartList.GetKeyForIDAndDescription(firstPart.ID, firstPart.Description, refCount);                            
                        }
                        secondPart = secondParts.GetPartByKey(key);
                    }
                    if (secondPart != null)
                    {
                        CompareMultiLevelBOMPart(firstPart, secondPart, isCommon, parentAssemblyName, assemblyName, bomDifferences);
                    }
                    else
                    {
                        // The removed entry stores the part ID in the PartName slot, together with
                        // the parent path and the owning assembly name.
                        bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.PartRemoved, isCommon, parentAssemblyName, assemblyName, firstPart.ID, null, null, null, null));
                    }
                }
            }
            // New Parts might have been added to existing assembly check it first
            partRefCountDictionary = new Dictionary<string, int>();
            if (secondParts != null)
            {
                foreach (MultilevelBomPart secondPart in secondParts)
                {
                    MultilevelBomPart firstPart = null;
                    // A null first list leaves firstPart null, so every second-side part is
                    // reported as added.
                    if (firstParts != null)
                    {
                        int refCount = 0;
                        string key = MultilevelBomPartList.GetKeyForIDAndDescription(secondPart.ID, secondPart.Description, refCount); // There could be multiple part in the same SKU     
                        if (partRefCountDictionary.TryGetValue(key, out refCount))
                        {
                            partRefCountDictionary[key] = ++refCount;
                        }
                        else
                        {
                            partRefCountDictionary.Add(key, refCount);
                        }
                        if (refCount > 0)
                        {
                            key = MultilevelBomPartList.GetKeyForIDAndDescription(secondPart.ID, secondPart.Description, refCount);
                        }
                        firstPart = firstParts.GetPartByKey(key);
                    }
                    if (firstPart == null)
                    {
                        bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.PartAdded, isCommon, parentAssemblyName, assemblyName, secondPart.ID, null, null, null, null));
                    }
                }
            }
        }

        /// <summary>
        /// Compares the scalar fields of a matched part pair and adds one PartPropertyChanged entry
        /// per differing field, with the field name and both values as text. It then compares the
        /// part's own instructions, passing the part ID as partName. Each field is checked
        /// independently, so a part whose description and lot number both changed yields two
        /// entries.
        /// </summary>
        private static void CompareMultiLevelBOMPart(MultilevelBomPart firstPart, MultilevelBomPart secondPart, bool isCommon,
                string parentAssemblyName, string assemblyName, HashSet<PKTestingBOMCompareDifference> bomDifferences)
        {
            PKTestingBOMCompareErrorType errorType = PKTestingBOMCompareErrorType.PartPropertyChanged;
            // String fields use ==, which is ordinal and case-sensitive, so null on one side and
            // an empty string on the other count as a change.
            if (firstPart.Description != secondPart.Description)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, firstPart.ID, null, "Description", firstPart.Description, secondPart.Description));
            }
            if (firstPart.IsReplacement != secondPart.IsReplacement)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, firstPart.ID,null, "IsReplacement", firstPart.IsReplacement.ToString(), secondPart.IsReplacement.ToString()));
            }
            if (firstPart.LotNumber != secondPart.LotNumber)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, firstPart.ID, null,"LotNumber", firstPart.LotNumber, secondPart.LotNumber));
            }
            if (firstPart.NewLot != secondPart.NewLot)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, firstPart.ID,null, "NewLot", firstPart.NewLot.ToString(), secondPart.NewLot.ToString()));
            }
            if (firstPart.Purchased != secondPart.Purchased)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, firstPart.ID, null, "Purchased", firstPart.Purchased.ToString(), secondPart.Purchased.ToString()));
            }
            if (firstPart.SpecialOrder != secondPart.SpecialOrder)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, firstPart.ID,null, "SpecialOrder", firstPart.SpecialOrder.ToString(), secondPart.SpecialOrder.ToString()));
            }
            if (firstPart.Value != secondPart.Value)
            {
                // Non-string fields are compared by value and then recorded through ToString on
                // both sides, so the stored text is each value's default formatting.
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, firstPart.ID, null, "Value", firstPart.Value.ToString(), secondPart.Value.ToString()));
            }
            if (firstPart.WarehouseLocation != secondPart.WarehouseLocation)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, firstPart.ID,null, "WarehouseLocation", firstPart.WarehouseLocation, secondPart.WarehouseLocation));
            }

            // Compare a part level instructions; we know about the associations
            CompareMultiLevelBOMInstructions(firstPart.Instructions, secondPart.Instructions, isCommon,
                                             parentAssemblyName,assemblyName, firstPart.ID, bomDifferences);

        }

        /// <summary>
        /// Compares two instruction lists that belong either to an assembly (partName null) or to a
        /// part (partName is the part ID). List-level LotNumber and NewLot are checked first.
        /// Instructions are then paired by name through the list indexer. Removals record the old
        /// value as PreviousValue, additions record the new value as CurrentValue, and paired
        /// instructions go to CompareMultiLevelBOMInstruction.
        /// </summary>
        private static void CompareMultiLevelBOMInstructions(MultilevelBomInstructionList firstInstructions, MultilevelBomInstructionList secondInstructions,
                                                            bool isCommon, string parentAssemblyName, string assemblyName, string partName,
                                                            HashSet<PKTestingBOMCompareDifference> bomDifferences)
        {
            // Compare instruction list level properties
            PKTestingBOMCompareErrorType errorType = PKTestingBOMCompareErrorType.InstructionPropertyChanged;
            // List-level properties are compared only when both lists exist. A list present on one
            // side only shows up through its individual instructions as added or removed, not as a
            // lot change.
            if (firstInstructions != null && secondInstructions != null && firstInstructions.LotNumber != secondInstructions.LotNumber)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, partName, null, "LotNumber", firstInstructions.LotNumber, secondInstructions.LotNumber));
            }
            if (firstInstructions != null && secondInstructions != null && firstInstructions.NewLot != secondInstructions.NewLot)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName, partName, null, "NewLot", firstInstructions.NewLot.ToString(), secondInstructions.NewLot.ToString()));
            }

            if (firstInstructions != null)
            {
                foreach (MultilevelBomInstruction firstInstruction in firstInstructions)
                {
                    // Pairing here is by Name alone, with no occurrence index like the one parts
                    // and assemblies use.
                    MultilevelBomInstruction secondInstruction = secondInstructions != null ? secondInstructions[firstInstruction.Name] : null;
                    if (secondInstruction != null)
                    {
                        CompareMultiLevelBOMInstruction(firstInstruction, secondInstruction, isCommon, parentAssemblyName, assemblyName, partName,
                                                        bomDifferences);
                    }
                    else
                    {
                        bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.InstructionRemoved, isCommon, parentAssemblyName, assemblyName, partName, firstInstruction.Name,null, firstInstruction.Value,null));
                    }
                }
            }
            // New instructions may have been added; check for those
            if (secondInstructions != null)
            {
                foreach (MultilevelBomInstruction secondInstruction in secondInstructions)
                {
                    // A null first list makes every second-side instruction an addition.
                    if (firstInstructions == null || firstInstructions[secondInstruction.Name] == null)
                    {
                        bomDifferences.Add(new PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType.InstructionAdded, isCommon, parentAssemblyName, assemblyName, partName, secondInstruction.Name, null, null, secondInstruction.Value));
                    }
                }
            }                        
        }

        /// <summary>
        /// Reports at most two entries for a paired instruction: one if InstructionType differs and
        /// one if Value differs. Both are tagged with the instruction name and its owning part and
        /// assembly.
        /// </summary>
        private static void CompareMultiLevelBOMInstruction(MultilevelBomInstruction firstInstruction,
            MultilevelBomInstruction secondInstruction,bool isCommon,string parentAssemblyName, string assemblyName,string partName,
            HashSet<PKTestingBOMCompareDifference> bomDifferences)
        {
           
            PKTestingBOMCompareErrorType errorType = PKTestingBOMCompareErrorType.InstructionPropertyChanged;
            if (firstInstruction.InstructionType != secondInstruction.InstructionType)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName,partName,firstInstruction.Name, "InstructionType", firstInstruction.InstructionType.ToString(), secondInstruction.InstructionType.ToString()));
            }
            if (firstInstruction.Value != secondInstruction.Value)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, assemblyName,partName, firstInstruction.Name, "Value", firstInstruction.Value, secondInstruction.Value));
            }            
        }

        /// <summary>
        /// Checks 21 assembly fields one by one and adds an AssemblyPropertyChanged entry for each
        /// field that differs, naming the field and giving both values as text. Nothing
        /// short-circuits, so every differing field is reported. Entries carry the assembly's own
        /// name with the incoming parent path, the same placement CompareMultiLevelBOM uses for its
        /// parts and instructions.
        /// </summary>
        private static void CompareMultiLevelBOMProperties(MultilevelBom firstBOM, MultilevelBom secondBOM, bool isCommon,
                    string parentAssemblyName,  HashSet<PKTestingBOMCompareDifference> bomDifferences)
        {
            PKTestingBOMCompareErrorType errorType = PKTestingBOMCompareErrorType.AssemblyPropertyChanged;
            // Compare properties of the BOM
            if (firstBOM.BomAssemblyType != secondBOM.BomAssemblyType)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "BomAssemblyType", firstBOM.BomAssemblyType.ToString(), secondBOM.BomAssemblyType.ToString()));
            }
            if (firstBOM.BomLevel != secondBOM.BomLevel)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "BomLevel", firstBOM.BomLevel.ToString(), secondBOM.BomLevel.ToString()));
            }
            if (firstBOM.Description !=secondBOM.Description)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "Description", firstBOM.Description, secondBOM.Description));
            }
            if(firstBOM.DrawingReferenceID != secondBOM.DrawingReferenceID)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "DrawingReferenceID", firstBOM.DrawingReferenceID.ToString(), secondBOM.DrawingReferenceID.ToString()));
            }
            if(firstBOM.Exist != secondBOM.Exist)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "Exist", firstBOM.Exist.ToString(), secondBOM.Exist.ToString()));
            }
            if(firstBOM.Group != secondBOM.Group)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "Group", firstBOM.Group, secondBOM.Group));
            }
            if(firstBOM.LotNumber != secondBOM.LotNumber)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "LotNumber", firstBOM.LotNumber, secondBOM.LotNumber));
            }
            if(firstBOM.LotNumber2 != secondBOM.LotNumber2)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "LotNumber2", firstBOM.LotNumber2, secondBOM.LotNumber2));
            }
            if(firstBOM.MullWindowGroupIndex != secondBOM.MullWindowGroupIndex)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "MullWindowGroupIndex", firstBOM.MullWindowGroupIndex.ToString(), secondBOM.MullWindowGroupIndex.ToString()));
            }
            if(firstBOM.NewLot != secondBOM.NewLot)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "NewLot", firstBOM.NewLot.ToString(), secondBOM.NewLot.ToString()));
            }
            if(firstBOM.NewLot2 != secondBOM.NewLot2)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "NewLot2", firstBOM.NewLot2.ToString(), secondBOM.NewLot2.ToString()));
            }
            if(firstBOM.PartNumber != secondBOM.PartNumber)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "PartNumber", firstBOM.PartNumber, secondBOM.PartNumber));
            }
            if(firstBOM.Phantom != secondBOM.Phantom)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "Phantom", firstBOM.Phantom.ToString(), secondBOM.Phantom.ToString()));
            }
            if(firstBOM.Purchased != secondBOM.Purchased)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "Purchased", firstBOM.Purchased.ToString(), secondBOM.Purchased.ToString()));
            }
            if(firstBOM.ReferenceID != secondBOM.ReferenceID)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "ReferenceID", firstBOM.ReferenceID, secondBOM.ReferenceID));
            }
            if(firstBOM.RouteCode != secondBOM.RouteCode)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "RouteCode", firstBOM.RouteCode, secondBOM.RouteCode));
            }
            if(firstBOM.Rush != secondBOM.Rush)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "Rush", firstBOM.Rush.ToString(), secondBOM.Rush.ToString()));
            }
            if(firstBOM.SpecialOrder != secondBOM.SpecialOrder)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "SpecialOrder", firstBOM.SpecialOrder.ToString(), secondBOM.SpecialOrder.ToString()));
            }
            if(firstBOM.Value != secondBOM.Value)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "Value", firstBOM.Value.ToString(), secondBOM.Value.ToString()));
            }
            if(firstBOM.WarehouseLocation != secondBOM.WarehouseLocation)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "WarehouseLocation", firstBOM.WarehouseLocation, secondBOM.WarehouseLocation));
            }
            if(firstBOM.WindowIndex != secondBOM.WindowIndex)
            {
                bomDifferences.Add(new PKTestingBOMCompareDifference(errorType, isCommon, parentAssemblyName, firstBOM.Name, null, null, "WindowIndex", firstBOM.WindowIndex.ToString(), secondBOM.WindowIndex.ToString()));
            }

        }

        /// <summary>
        /// Returns the first wrapper whose LineItemID matches, or null when the list is null or
        /// empty or nothing matches; callers treat null as the line being absent on that side.
        /// </summary>
        private static MultilevelBomWrapper FindBOMForLine(List<MultilevelBomWrapper> searchList, string lineItemID)
        {
            MultilevelBomWrapper ret = null;
            if (searchList != null && searchList.Count > 0)
            {
                foreach (MultilevelBomWrapper multilevelBOM in searchList)
                {
                    // String.Compare with ignoreCase true applies the current culture's case
                    // rules, so LINE1 and line1 match.
                    if (String.Compare(lineItemID, multilevelBOM.LineItemID, true) == 0)
                    {
                        ret = multilevelBOM;
                        break;
                    }
                }
            }
            return ret;
        }
        
        /// <summary>
        /// Returns the first window list whose windowValue equals the given one, or null when the
        /// list is null or empty or nothing matches; callers treat null as the window being absent
        /// on that side.
        /// </summary>
        private static MultilevelBomList FindAssembliesInWindows(List<MultilevelBomList> searchWindows, string windowValue)
        {
            MultilevelBomList ret = null;
            if (searchWindows != null && searchWindows.Count > 0)
            {
                foreach (MultilevelBomList multilevelBOM in searchWindows)
                {
                    if (multilevelBOM.windowValue == windowValue)
                    {
                        ret = multilevelBOM;
                        break;
                    }
                }
            }
            return ret;
        }
    }
}

using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// Helper methods for the BOM variance and BOM completeness functions.
    /// ** These are just a refactoring of some of the if statement logic from the BOM Variance and Completeness function.
    /// </summary>
    public class BOMVarianceExceptionHelpers
    {
        /// <summary>
        /// Separates an assembly name from its occurrence number in comparison paths, so a repeated
        /// child such as "Frame" becomes "Frame" followed by this character and "2" and cannot
        /// match a real name.
        /// </summary>
        private const char ASSEMBLY_NUMBER_DELIMITER = '\x0001';
        
        /// <summary>
        /// Called recursively to set the window index, depth, and group number for the specified bom and
        /// all of its child components
        /// </summary>
        /// <param name="assembly">MultilevelBom to set properties for</param>
        public static void SetMultilevelBomAssemblyProperties(MultilevelBom assembly)
        {
            // A null assembly is skipped, so the recursion stops at leaves and at missing
            // children.
            if (assembly != null)
            {
                // Enumerating a MultilevelBom yields its child assemblies; every descendant
                // inherits the top assembly's group index, level and window index, so the whole
                // subtree is keyed and pathed the same way during comparison.
                foreach (MultilevelBom mfgAssembly in assembly)
                {
                    mfgAssembly.MullWindowGroupIndex = assembly.MullWindowGroupIndex;
                    mfgAssembly.BomLevel = assembly.BomLevel;
                    mfgAssembly.WindowIndex = assembly.WindowIndex;

                    // Recurses after copying, so each child passes the values it just received
                    // down to its own children.
                    SetMultilevelBomAssemblyProperties(mfgAssembly);
                }
            }
        }

        /// <summary>
        /// Checks the BOMs against each other for exceptions and sets the exception on the 
        /// MultilevelBomList passed in as the primary BOM.
        /// 
        /// 
        /// ** Regarding the extra 'IsPk1' flag**
        /// What is passed in as the primary and secondary are just two BOMs to run this exception function on, 
        /// The need to know if the lists are for PK 1 and PK 2 (versus just being a primaryPK and secondaryPK) comes in when the program is putting the exception values on the 
        /// display grid, some control is needed to say whether to put those values in the PK 1 column or the PK2 column. 
        /// The variables in this current assembly could probably be better named but since this extra flag is only used here and is defined from within this routine, its not so bad 
        /// to know that it is OK.
        /// </summary>
        /// <param name="primaryPKAssemblies">The multilevelBomList on which the exception is set.</param>
        /// <param name="comparePKAssemblies">The multilevelBomList that will be used to compare.</param>
        /// <param name="IsPK1">Identifies if the secondary bomlist is PK1.</param>
        public static void SetBOMExceptions(MultilevelBomList primaryPKAssemblies, MultilevelBomList comparePKAssemblies, bool IsPK1, bool CheckInstructionsAndValues)
        {
            // Both sides are flattened the same way, so assemblies at the same position get
            // identical group keys and paths on each side.
            Dictionary<string, List<AssemblyComparisonInfo>> dictPrimaryAssemblyInfos = GetBOMAssembliesForComparison(primaryPKAssemblies);
            Dictionary<string, List<AssemblyComparisonInfo>> dictCompareAssemblyInfos = GetBOMAssembliesForComparison(comparePKAssemblies);
            
            // Exceptions are written only onto the primary side; run again with the lists swapped
            // to flag items that exist only in the comparison BOM.
            SetMultilevelBomExceptions(dictPrimaryAssemblyInfos, dictCompareAssemblyInfos, IsPK1, CheckInstructionsAndValues);
        }
        

        /// <summary>
        /// Sets the bom level information for all mfgassemblies...
        /// </summary>
        /// <param name="primaryAssemblyInfos">The primary assembly info list</param>
        /// <param name="compareAssemblyInfos">The compare assembly info list</param>
        private static void SetMultilevelBomExceptions(Dictionary<string, List<AssemblyComparisonInfo>> dictPrimaryAssemblyInfos, Dictionary<string, List<AssemblyComparisonInfo>> dictCompareAssemblyInfos, bool IsPK1, bool CheckInstructionsAndValues)
        {
            List<AssemblyComparisonInfo> lstCompareAssemblyInfos;
            
            // Groups are matched by the MullWindowGroupIndex key; a group with no counterpart
            // compares against an empty list, so every assembly in it is reported as missing.
            foreach( KeyValuePair<string, List<AssemblyComparisonInfo>> kvpPrimaryItem in dictPrimaryAssemblyInfos )
            {
                lstCompareAssemblyInfos = new List<AssemblyComparisonInfo>();

                if (dictCompareAssemblyInfos.ContainsKey(kvpPrimaryItem.Key))
                {
                    lstCompareAssemblyInfos = dictCompareAssemblyInfos[kvpPrimaryItem.Key];
                }
                
                foreach (AssemblyComparisonInfo oAssemblyInfo in kvpPrimaryItem.Value)
                {
                    //See if this assembly exists at the same position in the comparison list...
                    AssemblyComparisonInfo compareAssemblyInfo = lstCompareAssemblyInfos.Find(
                        delegate(AssemblyComparisonInfo c)
                        {
                            // A match needs the same path and the same name; an assembly moved
                            // under another parent, or the third copy when the other side has only
                            // two, counts as missing.
                            return (c.Path == oAssemblyInfo.Path && c.Assembly.Name == oAssemblyInfo.Assembly.Name);
                        });
                    
                    if (compareAssemblyInfo != null)
                    {
                        MultilevelBom primaryAssembly = oAssemblyInfo.Assembly;
                        MultilevelBom compareAssembly = compareAssemblyInfo.Assembly;

                        // Instructions are compared before parts; both calls only add exceptions
                        // and never clear existing ones.
                        if (primaryAssembly != null && compareAssembly != null)
                        {
                            SetInstructionBomExceptions(primaryAssembly.Name, oAssemblyInfo.Path, primaryAssembly.Instructions, compareAssembly.Instructions, IsPK1, true, CheckInstructionsAndValues, oAssemblyInfo.AssemblyCount);
                            // above the last true/false indicates if the instruction is for an assembly...
                            SetPartBomExceptions(primaryAssembly.Name, oAssemblyInfo.Path, primaryAssembly.Parts, compareAssembly.Parts, IsPK1, CheckInstructionsAndValues, oAssemblyInfo.AssemblyCount);
                        }
                    }
                    else
                    {
                        // Only the missing assembly itself is flagged; its instructions, parts and
                        // child assemblies are still visited as their own entries and flagged
                        // through their own missing paths.
                        SetMultilevelBomException(oAssemblyInfo.Assembly, oAssemblyInfo.Path, IsPK1, oAssemblyInfo.AssemblyCount);
                    }
                }
            }
        }

        /// <summary>
        /// Compares the primary list of parts against the secondary list of parts and applies the found exceptions
        /// toth eprimary list.
        /// </summary>
        /// <param name="primaryAssembly">The multilevel bom that will have the exceptions applied to it.</param>
        /// <param name="secondaryAssembly">The multilevel bom that is comparing against the primary bom.</param>
        private static void SetInstructionBomExceptions(string sAssemblyName, string sAssemblyPath, MultilevelBomInstructionList oPrimaryInstructions, MultilevelBomInstructionList oSecondaryInstructions, bool IsPK1, bool IsAssemblyException, bool CheckInstructionsAndValues, int iAssemblyCount)
        {
            // Instructions are matched by name only, taking the first of that name on the other
            // side, so duplicate names in the primary list all compare against the same
            // instruction.
            bool isException;

            foreach (MultilevelBomInstruction oInstruction in oPrimaryInstructions)
            {
                isException = false;
                MultilevelBomInstruction oComparisonInstruction = GetMultilevelBomInstructionFromListByName(oSecondaryInstructions, oInstruction.Name);

                if (oComparisonInstruction != null)
                {
                    // When values are not checked, only an instruction absent from the other side
                    // counts as an exception.
                    if (CheckInstructionsAndValues == true)
                    {
                        isException = HasBomException(oInstruction, oComparisonInstruction);
                    }
                }
                else
                {
                    isException = true;
                }

                if (isException == true)
                {
                    // oComparisonInstruction is null for a missing instruction; the exception then
                    // records an empty comparison value.
                    SetMultilevelBomInstructionBomException(sAssemblyName, sAssemblyPath, oInstruction, oComparisonInstruction, IsPK1, IsAssemblyException, iAssemblyCount);
                }
            }
        }

        /// <summary>
        /// Compares the primary list of parts against the secondary list of parts and applies the found exceptions
        /// to the primary list.
        /// </summary>
        /// <param name="primaryAssembly">The multilevel bom that will have the exceptions applied to it.</param>
        /// <param name="secondaryAssembly">The multilevel bom that is comparing against the primary bom.</param>
        private static void SetPartBomExceptions(string sAssemblyName, string sAssemblyPath, MultilevelBomPartList oPrimaryParts, MultilevelBomPartList oSecondaryParts, bool IsPK1, bool CheckInstructionsAndValues, int iAssemblyCount)
        {
            bool isException;
            BOMExceptionType exceptionType;
            // Counts how often each description has appeared so far, so the nth part with a
            // description is paired with the nth part of that description on the other side.
            Dictionary<string, int> dictPartCount = new Dictionary<string, int>();
            int iCurrentPartCount = 0;

            foreach (MultilevelBomPart oPrimaryPart in oPrimaryParts)
            {
                if (dictPartCount.ContainsKey(oPrimaryPart.Description))
                {
                    dictPartCount[oPrimaryPart.Description] += 1;
                }
                else
                {
                    dictPartCount.Add(oPrimaryPart.Description, 1);
                }

                iCurrentPartCount = dictPartCount[oPrimaryPart.Description];
                isException = false;
                // MissingItem is the default and stays only when no comparison part is found; the
                // value check replaces it with ID, Value or None.
                exceptionType = BOMExceptionType.MissingItem;
                MultilevelBomPart oComparisonPart  = new MultilevelBomPart();
                oComparisonPart = GetMultilevelBomPartFromListByName(oSecondaryParts, oPrimaryPart.Description, iCurrentPartCount);

                if (oComparisonPart != null)
                {
                    if (CheckInstructionsAndValues == true)
                    {
                        isException = HasBomException(oPrimaryPart, oComparisonPart, out exceptionType);
                    }

                    // A part's own instructions are compared only when the part itself has no ID
                    // or value difference, so each part shows at most one kind of exception.
                    if (isException == false)
                    {
                        SetInstructionBomExceptions(sAssemblyName, sAssemblyPath, oPrimaryPart.Instructions, oComparisonPart.Instructions, IsPK1, false, CheckInstructionsAndValues, iAssemblyCount);
                    }
                }
                else
                {
                    isException = true;
                }

                if (isException == true)
                {
                    // oComparisonPart is null only for MissingItem, which reads nothing from it;
                    // ID and Value read it.
                    SetMultilevelBomPartBomException(sAssemblyName, sAssemblyPath, oPrimaryPart, oComparisonPart, IsPK1, exceptionType, iAssemblyCount);
                }
            }
        }

        /// <summary>
        /// Sets the exception on a multilevel bom part
        /// </summary>
        /// <param name="oPrimaryPart">The primary part that the exception will be applied to.</param>
        /// <param name="oSecondaryPart">The comparison part used to extract the value and save to the bom exception on the primary part.</param>
        private static void SetMultilevelBomPartBomException(string sAssemblyName, string sAssemblyPath, MultilevelBomPart oPrimaryPart, MultilevelBomPart oSecondaryPart, bool IsPK1, BOMExceptionType oExceptionType, int iAssemblyCount)
        {
            string sSavedPKValue = string.Empty;
            string sPK1Value = string.Empty;
            string sAssemblyPartName = string.Empty;
            // An existing exception object is reused and overwritten, so the last comparison run
            // decides the fields it sets, while fields it leaves alone keep earlier values.
            BOMException oBomException = oPrimaryPart.BOMException;

            if (oBomException == null)
            {
                oBomException = new BOMException();
            }

            oBomException.AssemblyCount = iAssemblyCount;
            oBomException.ExceptionType = oExceptionType;

            switch (oExceptionType)
            {
                case BOMExceptionType.MissingItem:
                    {
                        sAssemblyPartName = oPrimaryPart.Description;
                        sSavedPKValue = oPrimaryPart.Description;
                        // For a missing part the PK column shows the resource text for a missing
                        // item rather than a value.
                        sPK1Value = PKTestingResources.Strings.BOMExceptionVarianceValueForMissingItem;
                        break;
                    }
                // ID and Value leave AssemblyPartName empty.
                case BOMExceptionType.ID:
                    {
                        sSavedPKValue = oPrimaryPart.ID;
                        sPK1Value = oSecondaryPart.ID;
                        break;
                    }
                case BOMExceptionType.Value:
                    {
                        sSavedPKValue = oPrimaryPart.Value.ToString();
                        sPK1Value = oSecondaryPart.Value.ToString();
                        break;
                    }
            }

            oBomException.AssemblyName = sAssemblyName;
            oBomException.AssemblyPartName = sAssemblyPartName;
            oBomException.SavedPKValue = sSavedPKValue;

            // Stores only the parent portion of the path: "WindowIndex3/Frame/Sash" becomes
            // "WindowIndex3/Frame". A path with no slash, or only a leading one, leaves
            // AssemblyPath unchanged.
            if (string.IsNullOrEmpty(sAssemblyPath) == false)
            {
                int iLastIndexOfSlash = sAssemblyPath.LastIndexOf('/');

                if(iLastIndexOfSlash > 0)
                {
                    oBomException.AssemblyPath = sAssemblyPath.Substring(0, iLastIndexOfSlash);
                }
            }

            // IsPK1 chooses the grid column; the same local value fills the PK 2 column when
            // comparing against the second generated BOM.
            if (IsPK1 == true)
            {
                oBomException.PK1Value = sPK1Value;
            }
            else
            {
                oBomException.PK2Value = sPK1Value;
            }

            oPrimaryPart.BOMException = oBomException;
        }

        /// <summary>
        /// Sets the exception on a multilevel bom
        /// </summary>
        /// <param name="oAssembly">The primary bom that the exception will be applied to.</param>
        /// <param name="oSecondaryAssembly">The comparison bom used to determine the value and save to the bom exception on the primary bom.</param>
        private static void SetMultilevelBomException(MultilevelBom oAssembly, string sAssemblyPath, bool IsPK1, int iAssemblyCount)
        {
            BOMException oBomException = oAssembly.BOMException;

            if (oBomException == null)
            {
                oBomException = new BOMException();
            }

            // Always MissingAssembly, since this is reached only when no assembly with the same
            // path and name exists on the other side.
            oBomException.ExceptionType = BOMExceptionType.MissingAssembly;
            oBomException.AssemblyName = oAssembly.Name;
            oBomException.SavedPKValue = oAssembly.Name;
            oBomException.AssemblyCount = iAssemblyCount;

            if (string.IsNullOrEmpty(sAssemblyPath) == false)
            {
                int iLastIndexOfSlash = sAssemblyPath.LastIndexOf('/');

                if(iLastIndexOfSlash > 0)
                {
                    oBomException.AssemblyPath = sAssemblyPath.Substring(0, iLastIndexOfSlash);
                }
            }

            if (IsPK1 == true)
            {
                oBomException.PK1Value = PKTestingResources.Strings.BOMExceptionVarianceValueForMissingItem;
            }
            else
            {
                oBomException.PK2Value = PKTestingResources.Strings.BOMExceptionVarianceValueForMissingItem;
            }

            oAssembly.BOMException = oBomException;
        }

        /// <summary>
        /// Sets the exception on a multilevel bom instruction
        /// </summary>
        /// <param name="oPrimaryInstruction">The primary instruction that the exception will be applied to.</param>
        /// <param name="oSecondaryInstruction">The comparison instruction used to extract the value and save to the exception bom on the primary instruction.</param>
        private static void SetMultilevelBomInstructionBomException(string sAssemblyName, string sAssemblyPath, MultilevelBomInstruction oPrimaryInstruction, MultilevelBomInstruction oSecondaryInstruction, bool IsPK1, bool IsAssemblyInstruction, int iAssemblyCount)
        {
            BOMException oBomException = oPrimaryInstruction.BOMException;

            if (oBomException == null)
            {
                oBomException = new BOMException();
            }

            oBomException.PartInstructionName = oPrimaryInstruction.Name;
            oBomException.SavedPKValue = oPrimaryInstruction.Value;
            oBomException.AssemblyName = sAssemblyName;
            oBomException.AssemblyCount = iAssemblyCount;

            if (string.IsNullOrEmpty(sAssemblyPath) == false)
            {
                int iLastIndexOfSlash = sAssemblyPath.LastIndexOf('/');

                if(iLastIndexOfSlash > 0)
                {
                    oBomException.AssemblyPath = sAssemblyPath.Substring(0, iLastIndexOfSlash);
                }
            }
            if (IsAssemblyInstruction == true)
            {
                oBomException.ExceptionType = BOMExceptionType.AssemblyInstruction;
            }
            else
            {
                oBomException.ExceptionType = BOMExceptionType.PartInstruction;
            }
            // A missing comparison instruction leaves an empty PK value, unlike parts and
            // assemblies, which show the resource text for a missing item.
            if (oSecondaryInstruction != null)
            {
                if (IsPK1 == true)
                {
                    oBomException.PK1Value = oSecondaryInstruction.Value;
                }
                else
                {
                    oBomException.PK2Value = oSecondaryInstruction.Value;
                }
            }
            else
            {
                if (IsPK1 == true)
                {
                    oBomException.PK1Value = string.Empty;
                }
                else
                {
                    oBomException.PK2Value = string.Empty;
                }
            }

            oPrimaryInstruction.BOMException = oBomException;
        }

        /// <summary>
        /// Determines if the two boms differ by name.
        /// </summary>
        /// <param name="oPrimaryBom">The primary bom.</param>
        /// <param name="oSecondaryBom">The comparison bom.</param>
        /// <returns>True when either bom is missing or the names differ.</returns>
        private static bool HasBomException(MultilevelBom oPrimaryBom, MultilevelBom oSecondaryBom)
        {
            bool isException = false;

            if (oPrimaryBom != null && oSecondaryBom != null)
            {
                if (oPrimaryBom.Name != oSecondaryBom.Name)
                {
                    isException = true;
                }
            }
            else
            {
                isException = true;
            }

            return isException;
        }

        /// <summary>
        /// Determines if two instructions of the same name have different values.
        /// </summary>
        /// <param name="oPrimaryInstruction">The primary instruction.</param>
        /// <param name="oSecondaryInstruction">The comparison instruction.</param>
        /// <returns>True when either instruction is missing or the values differ.</returns>
        private static bool HasBomException(MultilevelBomInstruction oPrimaryInstruction, MultilevelBomInstruction oSecondaryInstruction)
        {
            bool isException = false;

            if (oPrimaryInstruction != null && oSecondaryInstruction != null)
            {
                // Instructions with different names are not an exception here; callers match by
                // name first, so this compares values only.
                if (oPrimaryInstruction.Name == oSecondaryInstruction.Name && oPrimaryInstruction.Value != oSecondaryInstruction.Value)
                {
                    isException = true;
                }
            }
            else
            {
                isException = true;
            }

            return isException;
        }

        /// <summary>
        /// Determines if two parts of the same description have a different ID or value.
        /// </summary>
        /// <param name="oPrimaryPart">The primary part.</param>
        /// <param name="oSecondaryPart">The comparison part.</param>
        /// <param name="oExceptionType">The type of the exception found.</param>
        /// <returns>True when an exception was found.</returns>
        private static bool HasBomException(MultilevelBomPart oPrimaryPart, MultilevelBomPart oSecondaryPart, out BOMExceptionType oExceptionType)
        {
            oExceptionType = BOMExceptionType.None;

            // Parts with different descriptions, or a null part, give no exception; ID takes
            // precedence over Value when both differ.
            if (oPrimaryPart != null && oSecondaryPart != null && oPrimaryPart.Description == oSecondaryPart.Description)
            {
                if (oPrimaryPart.ID != oSecondaryPart.ID)
                {
                    oExceptionType = BOMExceptionType.ID;
                }
                else if (oPrimaryPart.Value != oSecondaryPart.Value)
                {
                    oExceptionType = BOMExceptionType.Value;
                }
            }

            // Both ID and Value are compared with != on their declared types; the comparison is by
            // value only if those types define it that way.
            return oExceptionType != BOMExceptionType.None;
        }

        /// <summary>
        /// Finds the instruction in the multilevel bom instruction list by name.
        /// </summary>
        /// <param name="instructions">The list of instructions to inspect.</param>
        /// <param name="name">The name to use to find the instruction in the list.</param>
        /// <returns>The found multilevelbom instruction, null if there the instruction did not exist in the list.</returns>
        public static MultilevelBomInstruction GetMultilevelBomInstructionFromListByName(MultilevelBomInstructionList instructions, string name)
        {
            // Returns the first match; a null list throws on enumeration.
            foreach (MultilevelBomInstruction inst in instructions)
            {
                if (inst.Name == name)
                {
                    return inst;
                }
            }

            return null;
        }

        /// <summary>
        /// Gets a multilevelbompart from the list of multilevelbomparts by description
        /// </summary>
        /// <param name="parts">The list of parts to use to perform the search in.</param>
        /// <param name="description">The name that will be used in the search.</param>
        /// <returns>The MultilevelBomPart object that contains the matching name, null if no matching part exists in the list.</returns>
        public static MultilevelBomPart GetMultilevelBomPartFromListByName(MultilevelBomPartList parts, string description, int partCountToLookfor)
        {
            // partCountToLookfor is 1-based: 2 returns the second part with that description, and
            // null if there are fewer.
            int iCurrentPartCount = 0;

            foreach (MultilevelBomPart part in parts)
            {
                if (part.Description == description)
                {
                    iCurrentPartCount += 1;

                    if (iCurrentPartCount == partCountToLookfor)
                    {
                        return part;
                    }
                }
            }

            return null;
        }
        
        /// <summary>
        /// Creates an organized list of bom comparison info.  Populates the dictionary
        /// with the assembly info in a key, value format where the key is the mullentype number
        /// and the value is a list of assembly info objects belonging to that group.
        /// </summary>
        /// <param name="assemblies">The assemblies to organize as comparison data.</param>
        /// <returns>A dictionary of assembly comparison info where the key is the MullenType group index and the values are lists of the assembly comparison info for each MullenType group.</returns>
        public static Dictionary<string, List<AssemblyComparisonInfo>> GetBOMAssembliesForComparison(MultilevelBomList assemblies)
        {
            Dictionary<string, List<AssemblyComparisonInfo>> dictAssemblyInfos = new Dictionary<string, List<AssemblyComparisonInfo>>();
            // Top-level paths are "<level><window index>/<name>" for WindowIndex, "<level>/<name>"
            // for MullenTypeIndex, otherwise just the name; child paths append "/<name>".
            string path = string.Empty;

            Dictionary<string, int> dictAssemblyCount = new Dictionary<string,int>();
            List<AssemblyComparisonInfo> lstAssemblyInfos = new List<AssemblyComparisonInfo>();

            foreach (MultilevelBom assembly in assemblies)
            {
                string sAssemblyName = assembly.Name;
                // The first occurrence of a name keeps count 0 here and becomes 1 after the loop
                // only if the name repeats, so 0 means the name is unique.
                int iAssemblyCount = 0;

                if (dictAssemblyCount.ContainsKey(assembly.Name))
                {
                    dictAssemblyCount[assembly.Name] += 1;
                    // Only the second and later copies get the delimiter and number in their path;
                    // the first keeps the plain name, so the two sides pair up by occurrence
                    // order.
                    sAssemblyName = sAssemblyName + ASSEMBLY_NUMBER_DELIMITER + dictAssemblyCount[assembly.Name];
                    iAssemblyCount = dictAssemblyCount[assembly.Name];
                }
                else
                {
                    dictAssemblyCount.Add(assembly.Name, 1);
                }

                if (assembly.BomLevel == MultilevelBomLevelTypes.WindowIndex)
                {
                    path = string.Format("{0}{1}/{2}", assembly.BomLevel.ToString(), assembly.WindowIndex.ToString(), sAssemblyName);
                }
                else if (assembly.BomLevel == MultilevelBomLevelTypes.MullenTypeIndex)
                {
                    path = string.Format("{0}/{1}", assembly.BomLevel.ToString(), sAssemblyName);
                }
                else
                {
                    path = sAssemblyName;
                }

                AssemblyComparisonInfo assemblyInfo = new AssemblyComparisonInfo(assembly, path, iAssemblyCount);
                lstAssemblyInfos.Add(assemblyInfo);
                // Descendants come first in the list and their parent is added after them; lookups
                // use Find on path and name, so this order affects only the order of output.
                List<AssemblyComparisonInfo> assemblyInfos = GetBOMAssembliesForComparison(assemblyInfo);
                assemblyInfos.Add(assemblyInfo);

                // Keyed by the group index as a string; top assemblies sharing a group index are
                // merged into one list.
                if (dictAssemblyInfos.ContainsKey(assembly.MullWindowGroupIndex.ToString()) == true)
                {
                    dictAssemblyInfos[assembly.MullWindowGroupIndex.ToString()].AddRange(assemblyInfos);
                }
                else
                {
                    dictAssemblyInfos.Add(assembly.MullWindowGroupIndex.ToString(), assemblyInfos);
                }
            }

            // Gives the first copy of a repeated name count 1, so the report can number copies 1,
            // 2, 3 while unique assemblies stay 0. The first copy's path is not changed.
            foreach (KeyValuePair<string, int> kvp in dictAssemblyCount)
            {
                if (kvp.Value > 1)
                {
                    // Where evaluates lazily, and First returns the earliest unnumbered copy in
                    // insertion order, which is the first occurrence.
                    IEnumerable<AssemblyComparisonInfo> assemblyCount = lstAssemblyInfos.Where(asm => asm.Assembly.Name == kvp.Key && asm.AssemblyCount == 0);

                    if (assemblyCount.Any() == true)
                    {
                        assemblyCount.First().AssemblyCount = 1;
                    }
                }
            }

            return dictAssemblyInfos;
        }

        /// <summary>
        /// Sets the comparison info for all child assemblies of the Multilevel Bom contained
        /// in the parent AssemblyComparisonInfo object.
        /// </summary>
        /// <param name="parentComparisonInfo">The parent comparison info object.</param>
        /// <returns>The assembly info list for all children of the current assemblycomparisoninfo..</returns>
        public static List<AssemblyComparisonInfo> GetBOMAssembliesForComparison(AssemblyComparisonInfo parentComparisonInfo)
        {
            List<AssemblyComparisonInfo> infos = new List<AssemblyComparisonInfo>();
            List<AssemblyComparisonInfo> lstAssemblyCountInfos = new List<AssemblyComparisonInfo>();

            Dictionary<string, int> dictNewAssembliesCount = new Dictionary<string, int>();

            // Numbering of duplicate names is per parent, so two parents can each have a child "X"
            // without either being numbered.
            foreach (MultilevelBom assembly in parentComparisonInfo.Assembly)
            {
                if (dictNewAssembliesCount.ContainsKey(assembly.Name))
                {
                    dictNewAssembliesCount[assembly.Name]++;

                    // Repeated child paths look like "<parent>/<name><delimiter><n>" with n
                    // starting at 2.
                    AssemblyComparisonInfo info = new AssemblyComparisonInfo(assembly,
                        string.Format("{0}/{1}{2}{3}", parentComparisonInfo.Path, assembly.Name, ASSEMBLY_NUMBER_DELIMITER, dictNewAssembliesCount[assembly.Name]),
                        dictNewAssembliesCount[assembly.Name]);

                    infos.Add(info);
                    lstAssemblyCountInfos.Add(info);

                    infos.AddRange(GetBOMAssembliesForComparison(info));
                }
                else
                {
                    dictNewAssembliesCount.Add(assembly.Name, 1);

                    AssemblyComparisonInfo info = new AssemblyComparisonInfo(assembly,
                        string.Format("{0}/{1}", parentComparisonInfo.Path, assembly.Name), 0);

                    infos.Add(info);
                    lstAssemblyCountInfos.Add(info);

                    infos.AddRange(GetBOMAssembliesForComparison(info));
                }
            }

            // As at the top level, the first of a repeated child name is set to count 1 only after
            // all siblings are seen.
            foreach (KeyValuePair<string, int> kvp in dictNewAssembliesCount)
            {
                if (kvp.Value > 1)
                {
                    IEnumerable<AssemblyComparisonInfo> assemblyCount = lstAssemblyCountInfos.Where(asm => asm.Assembly.Name == kvp.Key && asm.AssemblyCount == 0);

                    if (assemblyCount.Any() == true)
                    {
                        assemblyCount.First().AssemblyCount = 1;
                    }
                }
            }

            return infos;
        }

        /// <summary>
        /// Performs a search to determine if an organized list contains the specified key, when it does, the values
        /// are added to an existing collection overriding the existing values for the key.  When the key does not exist
        /// it is added.
        /// </summary>
        /// <param name="key">The key to search for.</param>
        /// <param name="value">The value to add to the list for the key.</param>
        /// <param name="dictOrganizer">A dictionary of assembly comparison lists organized by group index key.</param>
        /// <returns>The dictionary of organized list of assembly comparison objects with any new entries applied.</returns>
        private static void OrganizeAssemblyComparisonInfos(string key, List<AssemblyComparisonInfo> value, ref Dictionary<string, List<AssemblyComparisonInfo>> dictOrganizer)
        {
            // Any null dictionary, null list or empty key is silently ignored.
            if (dictOrganizer != null && !string.IsNullOrEmpty(key) && value != null)
            {
                if (dictOrganizer.ContainsKey(key))
                {
                    List<AssemblyComparisonInfo> oldList = dictOrganizer[key];
                    // Appends to the existing list rather than replacing it; the reassignment is a
                    // no-op since the list is the same instance.
                    oldList.AddRange(value);
                    dictOrganizer[key] = oldList;
                }
                else
                {
                    dictOrganizer.Add(key, value);
                }
            }
            
        }
    }
}

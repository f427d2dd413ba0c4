/*
 * Answers bill-of-materials template lookups from prebuilt maps keyed by parent ID. The
 * constructor stores the caller's list and dictionaries by reference. Every public Enumerate
 * method except the top-level branch of EnumerateChildAssemblies goes through
 * EnumerateAssignments, which yields nothing for a null map, a missing key or a null list instead
 * of throwing. Child-assembly lookups treat a null parent as the top level, and part instructions
 * take a two-step lookup, assembly first and then part. All methods are lazy iterators, so lookups
 * run only when the result is enumerated.
 */
using ZALDETIA.CommonLibrary;
using System.Collections.Generic;

namespace WeltaRia.BillOfMaterials
{
    public class BomTemplateAssignment
    {
        public BomTemplateAssignment(int templateID, int itemID)
        {
            BomTemplateID = templateID;
            AssignedItemID = itemID;
        }

        public int BomTemplateID { get; private set; }
        public int AssignedItemID { get; private set; }
    }

    public class BomTemplateAssignments
    {
        /// <summary>
        /// Keeps references rather than copies, so changes the caller later makes to these
        /// collections show up in enumerations started afterwards; any argument may be null.
        /// </summary>
        public BomTemplateAssignments(List<BomTemplateAssignment> topLevelAssemblies, Dictionary<int, List<BomTemplateAssignment>> parentAssemblyToChildAssemblies, Dictionary<int, List<BomTemplateAssignment>> parentAssemblyToAssemblyInstructions, Dictionary<int, List<BomTemplateAssignment>> parentAssemblyToParts, Dictionary<int, List<BomTemplateAssignment>> parentAssemblyToRoutingCodes, Dictionary<int, Dictionary<int, List<BomTemplateAssignment>>> parentAssemblyToPartToInstructions)
        {
            TopLevelAssemblies = topLevelAssemblies;
            ParentAssemblyToChildAssemblies = parentAssemblyToChildAssemblies;
            ParentAssemblyToAssemblyInstructions = parentAssemblyToAssemblyInstructions;
            ParentAssemblyToParts = parentAssemblyToParts;
            ParentAssemblyToRoutingCodes = parentAssemblyToRoutingCodes;
            ParentAssemblyToPartToInstructions = parentAssemblyToPartToInstructions;
        }

        /// <summary>
        /// With no access modifier these properties are private, so the collections are reachable
        /// only through the Enumerate methods.
        /// </summary>
        List<BomTemplateAssignment> TopLevelAssemblies { get; set; }
        Dictionary<int, List<BomTemplateAssignment>> ParentAssemblyToChildAssemblies { get; set; }
        Dictionary<int, List<BomTemplateAssignment>> ParentAssemblyToAssemblyInstructions { get; set; }
        Dictionary<int, List<BomTemplateAssignment>> ParentAssemblyToParts { get; set; }
        Dictionary<int, List<BomTemplateAssignment>> ParentAssemblyToRoutingCodes { get; set; }
        Dictionary<int, Dictionary<int, List<BomTemplateAssignment>>> ParentAssemblyToPartToInstructions { get; set; }

        /// <summary>
        /// A null parentAssemblyID yields TopLevelAssemblies, or nothing if that list is null; a
        /// value such as 5 yields the list stored under key 5 in ParentAssemblyToChildAssemblies.
        /// </summary>
        public IEnumerable<BomTemplateAssignment> EnumerateChildAssemblies(int? parentAssemblyID)
        {
            if (!parentAssemblyID.HasValue)
            {
                if (TopLevelAssemblies != null)
                {
                    foreach (var assembly in TopLevelAssemblies)
                    {
                        yield return assembly;
                    }
                }
            }
            else
            {
                foreach (var assembly in EnumerateAssignments(ParentAssemblyToChildAssemblies, parentAssemblyID.Value))
                {
                    yield return assembly;
                }
            }
        }

        public IEnumerable<BomTemplateAssignment> EnumerateAssemblyInstructions(int assemblyID)
        {
            foreach (var assignment in EnumerateAssignments(ParentAssemblyToAssemblyInstructions, assemblyID))
            {
                yield return assignment;
            }
        }

        public IEnumerable<BomTemplateAssignment> EnumerateParts(int assemblyID)
        {
            foreach (var assignment in EnumerateAssignments(ParentAssemblyToParts, assemblyID))
            {
                yield return assignment;
            }
        }

        public IEnumerable<BomTemplateAssignment> EnumerateRoutingCodes(int assemblyID)
        {
            foreach (var assignment in EnumerateAssignments(ParentAssemblyToRoutingCodes, assemblyID))
            {
                yield return assignment;
            }
        }

        /// <summary>
        /// For assemblyID 3 and partID 7, finds the inner map stored under 3, then the list under 7
        /// in it; a null outer map, a missing key or a null inner map yields nothing.
        /// </summary>
        public IEnumerable<BomTemplateAssignment> EnumeratePartInstructions(int assemblyID, int partID)
        {
            Dictionary<int, List<BomTemplateAssignment>> partToInstructions = null;
            if (ParentAssemblyToPartToInstructions != null && ParentAssemblyToPartToInstructions.TryGetValue(assemblyID, out partToInstructions) && partToInstructions != null)
            {
                foreach (var assignment in EnumerateAssignments(partToInstructions, partID))
                {
                    yield return assignment;
                }
            }
        }

        /// <summary>
        /// Shared null-safe lookup: yields the items of the list under parentID, or none when the
        /// map is null, the key is absent or the stored list is null. Because it iterates the live
        /// list, adding to or removing from that list mid-enumeration makes List throw.
        /// </summary>
        private IEnumerable<BomTemplateAssignment> EnumerateAssignments(Dictionary<int, List<BomTemplateAssignment>> parentIDToAssignments, int parentID)
        {
            List<BomTemplateAssignment> assignments = null;
            if (parentIDToAssignments != null && parentIDToAssignments.TryGetValue(parentID, out assignments) && assignments != null)
            {
                foreach (var assignment in assignments)
                {
                    yield return assignment;
                }
            }
        }
    }
}

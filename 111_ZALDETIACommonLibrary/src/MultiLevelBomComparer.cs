/*
 * Three IComparer classes give the list Sort overrides their order: assemblies and instructions by
 * Name, parts by ID. They use String.Compare, which is culture-sensitive and case-sensitive and
 * places a null string before any other. An argument of another type makes the cast throw.
 */
using System;
using System.Collections;

namespace ZALDETIA.CommonLibrary;

public class MultiLevelBomComparer : MarshalByRefObject, IComparer
{
    public int Compare(object obj1, object obj2)
    {
        MultilevelBom bom1 = (MultilevelBom)obj1;
        MultilevelBom bom2 = (MultilevelBom)obj2;

        return String.Compare(bom1.Name, bom2.Name);
    }
}

public class MultiLevelBomPartComparer : MarshalByRefObject, IComparer
{
    public int Compare(object obj1, object obj2)
    {
        MultilevelBomPart part1 = (MultilevelBomPart)obj1;
        MultilevelBomPart part2 = (MultilevelBomPart)obj2;

        return String.Compare(part1.ID, part2.ID);
    }
}

public class MultiLevelBomInstructionComparer : MarshalByRefObject, IComparer
{
    public int Compare(object obj1, object obj2)
    {
        MultilevelBomInstruction instruction1 = (MultilevelBomInstruction)obj1;
        MultilevelBomInstruction instruction2 = (MultilevelBomInstruction)obj2;


        return String.Compare(instruction1.Name, instruction2.Name);
    }

}

/*
 * Names processor families by fixed integer codes from 1 to 55 with no gaps, so any int in that
 * range casts to a named member. Any other value, including 0 (the default of an unset field),
 * casts without a name. Members whose name would start with a digit carry a leading underscore,
 * since C# identifiers cannot begin with a digit.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    public enum ProcessorFamilyType
    {
        Other = 1,
        /// <summary>
        /// Unknown takes the previous member's value plus one, so it is 2. Giving Other a different
        /// number would move Unknown with it.
        /// </summary>
        Unknown,
        /// <summary>
        /// These SuppressMessage attributes stop the CA1704 spelling rule from flagging the part
        /// given in MessageId. They are hints for code analysis and change neither the member's
        /// value nor its name at run time.
        /// </summary>
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "8086")]
        _8086 = 3,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "80286")]
        _80286 = 4,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "80386")]
        _80386 = 5,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "80486")]
        _80486 = 6,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "8087")]
        _8087 = 7,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "80287")]
        _80287 = 8,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "80387")]
        _80387 = 9,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "80487")]
        _80487 = 10,
        PentiumFamily = 11,
        PentiumPro = 12,
        PentiumII = 13,
        PentiumMMX = 14,
        Celeron = 15,
        PentiumIIXeon = 16,
        PentiumIII = 17,
        M1Family = 18,
        M2Family = 19,
        K5Family = 20,
        K6Family = 21,
        K6_2 = 22,
        K6_III = 23,
        Athlon = 24,
        PowerPCFamily = 25,
        PowerPC601 = 26,
        PowerPC603 = 27,
        PowerPC603Plus = 28,
        PowerPC604 = 29,
        AlphaFamily = 30,
        MIPSFamily = 31,
        SPARCFamily = 32,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "68040")]
        _68040 = 33,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "68xxxFamily")]
        _68xxxFamily = 34,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "68000")]
        _68000 = 35,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "68010")]
        _68010 = 36,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "68020")]
        _68020 = 37,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "68030")]
        _68030 = 38,
        HobbitFamily = 39,
        Weitek = 40,
        PA_RISCFamily = 41,
        V30Family = 42,
        PentiumIIIXeon = 43,
        AS400Family = 44,
        IBM390Family = 45,
        i860 = 46,
        i960 = 47,
        SH_3 = 48,
        SH_4 = 49,
        ARM = 50,
        StrongARM = 51,
        _6x86 = 52,
        MediaGX = 53,
        MII = 54,
        /// <summary>
        /// This is the highest code. Because the codes run one by one from 1, a new family needs a
        /// number above 55 to leave the existing codes unchanged.
        /// </summary>
        WinChip = 55
    }

}

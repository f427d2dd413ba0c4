/*
 * Names numeric language identifiers laid out like Windows language IDs. The low 10 bits hold the
 * primary language and the bits above hold the sublanguage, so value & 0x3FF gives the base
 * language and value >> 10 gives the regional variant. The list is not complete: casting an
 * unlisted identifier to this type keeps the number but gives no member name, and ToString then
 * returns the digits.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    public enum OSLanguageType
    {
        /// <summary>
        /// These three are bare primary codes with sublanguage 0, so no regional member equals
        /// them. To match a regional value against them, apply value &amp; 0x3FF first: 0x409 &amp;
        /// 0x3FF = 9 = English.
        /// </summary>
        Arabic = 1,
        Chinese = 4,
        English = 9,
        /// <summary>
        /// The sublanguage 1 block starts here: 0x401 = (1 &lt;&lt; 10) | 0x01, which is Arabic's
        /// primary code with the first sublanguage.
        /// </summary>
        Arabic_Saudi_Arabia = 0x401,
        Bulgarian = 0x402,
        Catalan = 0x403,
        Chinese_Taiwan = 0x404,
        Czech = 0x405,
        Danish = 0x406,
        German = 0x407,
        Greek = 0x408,
        English_US = 0x409,
        /// <summary>
        /// CA1704 flags dictionary misspellings in identifiers. This attribute silences that check
        /// only for the word in MessageId and does nothing at run time.
        /// </summary>
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "Traditional")]
        Spanish_TraditionalSort = 0x40a,
        Finnish = 0x40b,
        French_France = 0x40c,
        Hebrew = 0x40d,
        Hungarian = 0x40e,
        Icelandic = 0x40f,
        Italian_Italy = 0x410,
        Japanese = 0x411,
        Korean = 0x412,
        Dutch_Netherlands = 0x413,
        Norwegian_Bokmal = 0x414,
        Polish = 0x415,
        Portuguese_Brazil = 0x416,
        Rhaeto_Romanic = 0x417,
        Romanian = 0x418,
        Russian = 0x419,
        Croatian = 0x41a,
        Slovak = 0x41b,
        Albanian = 0x41c,
        Swedish = 0x41d,
        Thai = 0x41e,
        Turkish = 0x41f,
        Urdu = 0x420,
        Indonesian = 0x421,
        Ukrainian = 0x422,
        Belarusian = 0x423,
        Slovenian = 0x424,
        Estonian = 0x425,
        Latvian = 0x426,
        Lithuanian = 0x427,
        Farsi = 0x429,
        Vietnamese = 0x42a,
        Basque = 0x42d,
        Sorbian = 0x42e,
        Macedonian_Fyrom = 0x42f,
        Sutu = 0x430,
        Tsonga = 0x431,
        Tswana = 0x432,
        Xhosa = 0x434,
        Zulu = 0x435,
        Afrikaans = 0x436,
        Faeroese = 0x438,
        Hindi = 0x439,
        Maltese = 0x43a,
        Gaelic = 0x43c,
        Yiddish = 0x43d,
        Malay_Malaysia = 0x43e,
        /// <summary>
        /// This is the sublanguage 2 block: 0x801 = (2 &lt;&lt; 10) | 0x01. It shares primary code
        /// 1 with Arabic_Saudi_Arabia and differs only in the upper bits.
        /// </summary>
        Arabic_Iraq = 0x801,
        Chinese_RRC = 0x804,
        German_Switzerland = 0x807,
        English_UK = 0x809,
        Spanish_Mexico = 0x80a,
        French_Belgium = 0x80c,
        Italian_Switzerland = 0x810,
        Dutch_Belgium = 0x813,
        Norwegian_Nynorsk = 0x814,
        Portuguese_Portugal = 0x816,
        Romanian_Moldova = 0x818,
        Russian_Moldova = 0x819,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "Latin")]
        Serbian_Latin = 0x81a,
        Swedish_Finland = 0x81d,
        /// <summary>
        /// This is the sublanguage 3 block: 0xc01 = (3 &lt;&lt; 10) | 0x01. Later blocks keep
        /// raising the upper bits, up to the last member, 0x500a = (0x14 &lt;&lt; 10) | 0x0a.
        /// </summary>
        Arabic_Egypt = 0xc01,
        Chinese_HongKong = 0xc04,
        German_Austria = 0xc07,
        English_Australia = 0xc09,
        Spanish_InternationalSort = 0xc0a,
        French_Canada = 0xc0c,
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "Cyrillic")]
        Serbian_Cyrillic = 0xc1a,
        Arabic_Libya = 0x1001,
        Chinese_Singapore = 0x1004,
        German_Luxembourg = 0x1007,
        English_Canada = 0x1009,
        Spanish_Guatemala = 0x100a,
        French_Switzerland = 0x100c,
        Arabic_Algeria = 0x1401,
        German_Liechtenstein = 0x1407,
        English_NewZealand = 0x1409,
        Spanish_CostaRica = 0x140a,
        French_Luxembourg = 0x140c,
        Arabic_Morocco = 0x1801,
        English_Ireland = 0x1809,
        Spanish_Panama = 0x180a,
        Arabic_Tunisia = 0x1c01,
        English_SouthAfrica = 0x1c09,
        Spanish_DominicanRepublic = 0x1c0a,
        Arabic_Oman = 0x2001,
        English_Jamaica = 0x2009,
        Spanish_Venezuela = 0x200a,
        Arabic_Yemen = 0x2401,
        Spanish_Colombia = 0x240a,
        Arabic_Syria = 0x2801,
        English_Belize = 0x2809,
        Spanish_Peru = 0x280a,
        Arabic_Jordan = 0x2c01,
        English_Trinidad = 0x2c09,
        Spanish_Argentina = 0x2c0a,
        Arabic_Lebanon = 0x3001,
        Spanish_Ecuador = 0x300a,
        Arabic_Kuwait = 0x3401,
        Spanish_Chile = 0x340a,
        Arabic_UAE = 0x3801,
        Spanish_Uruguay = 0x380a,
        Arabic_Bahrain = 0x3c01,
        Spanish_Paraguay = 0x3c0a,
        Arabic_Qatar = 0x4001,
        Spanish_Bolivia = 0x400a,
        Spanish_ElSalvador = 0x440a,
        Spanish_Honduras = 0x480a,
        Spanish_Nicaragua = 0x4c0a,
        Spanish_PuertoRico = 0x500a
    }
}

/*
 * Builds a fixed 48-byte binary key from a link type plus up to three integer ids and two Guids,
 * and gives it byte-wise equality and a matching hash so it can serve as a key in a dictionary or
 * set. Each SetData overload checks that the link type is one it accepts, then hands the values to
 * CopyToKeyData, which packs them in a fixed order and zero-fills the rest. The overload with
 * nullable values that returns bool checks that every value the type needs is present, then either
 * returns false or throws InvalidDataException. The typed overloads throw for any type outside
 * their own list. Equals and GetHashCode read only KeyData, so a key must not be changed through
 * SetData while it sits in a hashed collection.
 */
using System;
using System.Text;
using System.IO;

namespace ZALDETIA.CommonLibrary.ProductGroups
{
    public class ProductGroupKey
    {
        /// <summary>
        /// Large enough for the longest layout: a 4-byte type, three 4-byte ints and two 16-byte
        /// Guids make 4 + 12 + 32 = 48. GetHashCode reads 12 bytes per pass, so this must stay a
        /// multiple of 12.
        /// </summary>
        private const int KEY_DATA_SIZE = 48;

        /// <summary>
        /// The key's only state; every SetData overload rewrites it through CopyToKeyData, and
        /// Equals and GetHashCode use all 48 bytes of it.
        /// </summary>
        private byte[] KeyData { get; set; }

        public ProductGroupKey()
        {
            // Allocated at full size, so Equals and GetHashCode can read 48 bytes even before any
            // SetData call.
            KeyData = new byte[KEY_DATA_SIZE];
        }

        /// <summary>
        /// Validating entry point: each case names the values its link type needs, and only when
        /// all of them are present are they packed; any extra values the case does not use are
        /// ignored. On a missing value or an unlisted type, KeyData is left unchanged and the
        /// method returns false, or it throws when ThrowExceptionForInvalidData is set. For
        /// example, WSIDtoDim with IntValue1 = 5 and GuidValue1 = g packs the type, 5 and g, while
        /// the same call without g returns false.
        /// </summary>
        public bool SetData(LinkedObjectsForProductGroups Type, int? IntValue1, int? IntValue2, int? IntValue3, Guid? GuidValue1, Guid? GuidValue2, bool ThrowExceptionForInvalidData)
        {
            bool ok = true;
            switch (Type)
            {
                // One-int types: IntValue1 goes to bytes 4 to 7 and bytes 8 to 47 are zeroed.
                case LinkedObjectsForProductGroups.WindowSet:
                case LinkedObjectsForProductGroups.GrillePattern:
                case LinkedObjectsForProductGroups.GrilleApp:
                case LinkedObjectsForProductGroups.TreeNode:
                case LinkedObjectsForProductGroups.MullQuestion:
                case LinkedObjectsForProductGroups.MullAnswer:
                case LinkedObjectsForProductGroups.MullOption:

                    if (!IntValue1.HasValue)
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, IntValue1.Value, null, null, null, null);
                    }

                    break;
                // An int followed by a Guid: the int goes to bytes 4 to 7 and the Guid to bytes 8
                // to 23.
                case LinkedObjectsForProductGroups.WSIDtoDim:
                case LinkedObjectsForProductGroups.WSIDtoLayoutQ:
                case LinkedObjectsForProductGroups.WSIDToMullH:
                case LinkedObjectsForProductGroups.WSIDToMullV:
                    if (!(IntValue1.HasValue && GuidValue1.HasValue))
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, IntValue1.Value, null, null, GuidValue1.Value, null);
                    }

                    break;
                // An int followed by two Guids, placed at bytes 8 to 23 and 24 to 39.
                case LinkedObjectsForProductGroups.WSIDtoDimtoDimAns:
                case LinkedObjectsForProductGroups.WSIDtoLayoutQtoLayoutA:
                    if (!(IntValue1.HasValue && GuidValue1.HasValue && GuidValue2.HasValue))
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, IntValue1.Value, null, null, GuidValue1.Value, GuidValue2.Value);
                    }

                    break;
                // Guid-only types: the Guid goes straight after the type, at bytes 4 to 19.
                case LinkedObjectsForProductGroups.Question:
                case LinkedObjectsForProductGroups.Answer:
                case LinkedObjectsForProductGroups.Dimension:
                case LinkedObjectsForProductGroups.DimensionAnswer:
                case LinkedObjectsForProductGroups.GrillePatternQuestion:
                case LinkedObjectsForProductGroups.GrillePatternAnswer:
                case LinkedObjectsForProductGroups.GrilleAppQuestion:
                case LinkedObjectsForProductGroups.GrilleAppAnswer:
                case LinkedObjectsForProductGroups.WrappingQuestion:
                case LinkedObjectsForProductGroups.WrappingAnswer:
                case LinkedObjectsForProductGroups.WindowDimension:
                case LinkedObjectsForProductGroups.WindowDimensionAnswer:
                case LinkedObjectsForProductGroups.LayoutQuestion:
                case LinkedObjectsForProductGroups.LayoutAnswer:
                case LinkedObjectsForProductGroups.WSIDToMull:
                    if (!GuidValue1.HasValue)
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, null, null, null, GuidValue1.Value, null);
                    }

                    break;
                case LinkedObjectsForProductGroups.QuestionToAnswer:
                    if (!(GuidValue1.HasValue && GuidValue2.HasValue))
                    {
                        ok = false;
                    }
                    else
                    {
                        // Both nullable Guids were checked just above, so both are written.
                        CopyToKeyData(Type, null, null, null, GuidValue1, GuidValue2);
                    }

                    break;
                // Two ints at bytes 4 and 8; no Guid is stored.
                case LinkedObjectsForProductGroups.WSIDtoWID:
                case LinkedObjectsForProductGroups.WindowSetIDToMull:

                    if (!(IntValue1.HasValue && IntValue2.HasValue))
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, IntValue1.Value, IntValue2.Value, null, null, null);
                    }

                    break;
                // Two ints, then the Guid at bytes 12 to 27.
                case LinkedObjectsForProductGroups.WSIDtoWIDtoWDim:
                case LinkedObjectsForProductGroups.WSIDtoWIDtoQ:

                    if (!(IntValue1.HasValue && IntValue2.HasValue && GuidValue1.HasValue))
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, IntValue1.Value, IntValue2.Value, null, GuidValue1.Value, null);
                    }

                    break;
                // Two ints and two Guids end at byte 43, so the last four bytes are zeroed.
                case LinkedObjectsForProductGroups.WSIDtoWIDtoWDimtoWDimA:
                case LinkedObjectsForProductGroups.WSIDtoWIDtoQtoA:

                    if (!(IntValue1.HasValue && IntValue2.HasValue && GuidValue1.HasValue && GuidValue2.HasValue))
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, IntValue1.Value, IntValue2.Value, null, GuidValue1.Value, GuidValue2.Value);
                    }

                    break;
                // Three ints, at bytes 4, 8 and 12.
                case LinkedObjectsForProductGroups.WSIDtoWIDtoWrapping:
                case LinkedObjectsForProductGroups.WSIDtoWIDtoGA:
                case LinkedObjectsForProductGroups.WSIDtoWIDtoGP:

                    if (!(IntValue1.HasValue && IntValue2.HasValue && IntValue3.HasValue))
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, IntValue1.Value, IntValue2.Value, IntValue3.Value, null, null);
                    }

                    break;
                // Three ints and one Guid end at byte 31.
                case LinkedObjectsForProductGroups.WSIDtoWIDtoWrappingtoWrapQ:
                case LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestion:
                case LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestion:

                    if (!(IntValue1.HasValue && IntValue2.HasValue && IntValue3.HasValue && GuidValue1.HasValue))
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, IntValue1.Value, IntValue2.Value, IntValue3.Value, GuidValue1.Value, null);
                    }

                    break;
                // The longest layout fills the buffer exactly: type 0 to 3, ints 4 to 15, Guids 16
                // to 31 and 32 to 47, so no padding is written.
                case LinkedObjectsForProductGroups.WSIDtoWIDtoWrappingtoWrapQtoWrapA:
                case LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestiontoGAAnswer:
                case LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestiontoGPAnswer:

                    if (!(IntValue1.HasValue && IntValue2.HasValue && IntValue3.HasValue && GuidValue1.HasValue && GuidValue2.HasValue))
                    {
                        ok = false;
                    }
                    else
                    {
                        CopyToKeyData(Type, IntValue1.Value, IntValue2.Value, IntValue3.Value, GuidValue1.Value, GuidValue2.Value);
                    }

                    break;
                // Any type not listed ends here, Series included, although the single-int overload
                // accepts Series.
                default:
                    //invalid data
                    ok = false;
                    break;
            }

            // The check comes after the switch, so on failure KeyData still holds whatever an
            // earlier SetData call stored.
            if (!ok && ThrowExceptionForInvalidData)
            {
                throw new System.IO.InvalidDataException();
            }

            return ok;
        }

        /// <summary>
        /// Strict single-int form: it throws for any other type instead of returning false. Unlike
        /// the validating overload, it also accepts Series.
        /// </summary>
        public void SetData(LinkedObjectsForProductGroups Type, int IntValue)
        {
            if (Type == LinkedObjectsForProductGroups.WindowSet
                || Type == LinkedObjectsForProductGroups.GrillePattern
                || Type == LinkedObjectsForProductGroups.GrilleApp
                || Type == LinkedObjectsForProductGroups.TreeNode
                || Type == LinkedObjectsForProductGroups.MullOption
                || Type == LinkedObjectsForProductGroups.MullQuestion
                || Type == LinkedObjectsForProductGroups.MullAnswer
                || Type == LinkedObjectsForProductGroups.Series)
            {
                CopyToKeyData(Type, IntValue, null, null, null, null);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        public void SetData(LinkedObjectsForProductGroups Type, int IntValue, Guid GuidValue)
        {
            // Same type set as the int-and-Guid case of the validating overload; the int lands at
            // bytes 4 to 7 and the Guid at bytes 8 to 23.
            if (Type == LinkedObjectsForProductGroups.WSIDtoDim || Type == LinkedObjectsForProductGroups.WSIDtoLayoutQ || Type == LinkedObjectsForProductGroups.WSIDToMullH || Type == LinkedObjectsForProductGroups.WSIDToMullV)
            {
                CopyToKeyData(Type, IntValue, null, null, GuidValue, null);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        public void SetData(LinkedObjectsForProductGroups Type, int IntValue, Guid GuidValue1, Guid GuidValue2)
        {
            // The two Guids follow the int, at bytes 8 to 23 and 24 to 39.
            if (Type == LinkedObjectsForProductGroups.WSIDtoDimtoDimAns || Type == LinkedObjectsForProductGroups.WSIDtoLayoutQtoLayoutA)
            {
                CopyToKeyData(Type, IntValue, null, null, GuidValue1, GuidValue2);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        public void SetData(LinkedObjectsForProductGroups Type, Guid GuidValue)
        {
            // Guid-only types: the Guid lands at bytes 4 to 19 and the rest is zeroed.
            if (Type == LinkedObjectsForProductGroups.Question
                || Type == LinkedObjectsForProductGroups.Answer
                || Type == LinkedObjectsForProductGroups.Dimension
                || Type == LinkedObjectsForProductGroups.DimensionAnswer
                || Type == LinkedObjectsForProductGroups.GrillePatternQuestion
                || Type == LinkedObjectsForProductGroups.GrillePatternAnswer
                || Type == LinkedObjectsForProductGroups.GrilleAppQuestion
                || Type == LinkedObjectsForProductGroups.GrilleAppAnswer
                || Type == LinkedObjectsForProductGroups.WrappingQuestion
                || Type == LinkedObjectsForProductGroups.WrappingAnswer
                || Type == LinkedObjectsForProductGroups.WindowDimension
                || Type == LinkedObjectsForProductGroups.WindowDimensionAnswer
                || Type == LinkedObjectsForProductGroups.LayoutQuestion
                || Type == LinkedObjectsForProductGroups.LayoutAnswer
                || Type == LinkedObjectsForProductGroups.WSIDToMull)
            {
                CopyToKeyData(Type, null, null, null, GuidValue, null);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        /// <summary>
        /// Looser form with nullable values and no presence check. CopyToKeyData skips a null
        /// value, so later values move forward: QuestionToAnswer with GuidValue1 null and
        /// GuidValue2 = g stores g at bytes 4 to 19, the same bytes a call passing g as GuidValue1
        /// would give. Some types get a different layout here than in the typed overloads;
        /// WindowSet, for example, stores two ints here but one in the single-int form.
        /// </summary>
        public void SetData(LinkedObjectsForProductGroups Type, Guid? GuidValue1, Guid? GuidValue2, int? IntValue1, int? IntValue2)
        {
            switch (Type)
            {
                case LinkedObjectsForProductGroups.GrillePattern:
                case LinkedObjectsForProductGroups.GrilleApp:
                    // The link type and the id in IntValue2 (where a rule keeps its grille app or
                    // pattern) are stored.
                    CopyToKeyData(Type, IntValue2, null, null, null, null);
                    break;
                // Two-Guid layout, with both ints ignored. When GuidValue2 is null, the bytes
                // match the single-Guid overload for the same type.
                case LinkedObjectsForProductGroups.Question:
                case LinkedObjectsForProductGroups.GrilleAppQuestion:
                case LinkedObjectsForProductGroups.WrappingQuestion:
                case LinkedObjectsForProductGroups.WindowDimension:
                case LinkedObjectsForProductGroups.WindowDimensionAnswer:
                case LinkedObjectsForProductGroups.QuestionToAnswer:
                case LinkedObjectsForProductGroups.WrappingQuestionToAnswer:
                case LinkedObjectsForProductGroups.WindowsetQuestion:
                case LinkedObjectsForProductGroups.WindowsetQuestionToAnswer:
                case LinkedObjectsForProductGroups.GrilleAppQuestionToAnswer:
                case LinkedObjectsForProductGroups.MullValueH:
                case LinkedObjectsForProductGroups.MullValueAnswerH:
                case LinkedObjectsForProductGroups.WindowsetDimension:
                case LinkedObjectsForProductGroups.WindowsetDimensionAnswer:
                case LinkedObjectsForProductGroups.MullValueV:
                case LinkedObjectsForProductGroups.MullValueAnswerV:
                    CopyToKeyData(Type, null, null, null, GuidValue1, GuidValue2);
                    break;
                // Two-int layout, with both Guids ignored.
                case LinkedObjectsForProductGroups.MullType:
                case LinkedObjectsForProductGroups.MullTypeAnswer:
                case LinkedObjectsForProductGroups.MullOptionAnswerH:
                case LinkedObjectsForProductGroups.MullQuestionToAnswer:
                case LinkedObjectsForProductGroups.GrilleType:
                case LinkedObjectsForProductGroups.MullOptionAnswerV:
                case LinkedObjectsForProductGroups.MullQuestion:
                case LinkedObjectsForProductGroups.WindowSet:
                case LinkedObjectsForProductGroups.MullOptionH:
                case LinkedObjectsForProductGroups.MullOptionV:
                case LinkedObjectsForProductGroups.GrillePatternQuestion:
                case LinkedObjectsForProductGroups.GrillePatternAnswer:
                case LinkedObjectsForProductGroups.GrilleAppAnswer:
                    CopyToKeyData(Type, IntValue1, IntValue2, null, null, null);
                    break;
                // Series keeps only IntValue1; IntValue2 and the Guids are dropped.
                case LinkedObjectsForProductGroups.Series:
                    CopyToKeyData(Type, IntValue1, null, null, null, null);
                    break;
                default:
                    // Nothing has been written yet, so KeyData keeps its earlier content.
                    throw new System.IO.InvalidDataException();
            }
        }

        public void SetData(LinkedObjectsForProductGroups Type, int IntValue1, int IntValue2)
        {
            // WindowSet is also accepted here, which gives it a two-int layout rather than the
            // single-int one.
            if (Type == LinkedObjectsForProductGroups.WSIDtoWID || Type == LinkedObjectsForProductGroups.WindowSetIDToMull || Type == LinkedObjectsForProductGroups.WindowSet)
            {
                CopyToKeyData(Type, IntValue1, IntValue2, null, null, null);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        public void SetData(LinkedObjectsForProductGroups Type, int IntValue1, int IntValue2, Guid GuidValue)
        {
            // Two ints, then the Guid at bytes 12 to 27.
            if (Type == LinkedObjectsForProductGroups.WSIDtoWIDtoWDim || Type == LinkedObjectsForProductGroups.WSIDtoWIDtoQ)
            {
                CopyToKeyData(Type, IntValue1, IntValue2, null, GuidValue, null);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        public void SetData(LinkedObjectsForProductGroups Type, int IntValue1, int IntValue2, Guid GuidValue1, Guid GuidValue2)
        {
            // Two ints and two Guids fill bytes 4 to 43, leaving four zero bytes.
            if (Type == LinkedObjectsForProductGroups.WSIDtoWIDtoWDimtoWDimA || Type == LinkedObjectsForProductGroups.WSIDtoWIDtoQtoA)
            {
                CopyToKeyData(Type, IntValue1, IntValue2, null, GuidValue1, GuidValue2);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        public void SetData(LinkedObjectsForProductGroups Type, int IntValue1, int IntValue2, int IntValue3)
        {
            // Three ints at bytes 4, 8 and 12; bytes 16 to 47 are zeroed.
            if (Type == LinkedObjectsForProductGroups.WSIDtoWIDtoWrapping || Type == LinkedObjectsForProductGroups.WSIDtoWIDtoGA || Type == LinkedObjectsForProductGroups.WSIDtoWIDtoGP)
            {
                CopyToKeyData(Type, IntValue1, IntValue2, IntValue3, null, null);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        public void SetData(LinkedObjectsForProductGroups Type, int IntValue1, int IntValue2, int IntValue3, Guid GuidValue)
        {
            // Three ints, then the Guid at bytes 16 to 31.
            if (Type == LinkedObjectsForProductGroups.WSIDtoWIDtoWrappingtoWrapQ || Type == LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestion || Type == LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestion)
            {
                CopyToKeyData(Type, IntValue1, IntValue2, IntValue3, GuidValue, null);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        public void SetData(LinkedObjectsForProductGroups Type, int IntValue1, int IntValue2, int IntValue3, Guid GuidValue1, Guid GuidValue2)
        {
            // The full layout: three ints and two Guids fill all 48 bytes.
            if (Type == LinkedObjectsForProductGroups.WSIDtoWIDtoWrappingtoWrapQtoWrapA || Type == LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestiontoGAAnswer || Type == LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestiontoGPAnswer)
            {
                CopyToKeyData(Type, IntValue1, IntValue2, IntValue3, GuidValue1, GuidValue2);
            }
            else
            {
                throw new System.IO.InvalidDataException();
            }
        }

        /// <summary>
        /// Packs the values in a fixed order (type, Int1, Int2, Int3, Guid1, Guid2), writing each
        /// present value right after the previous one and skipping nulls without a gap, then zeroes
        /// every byte after the last one written. The zero fill matters because the buffer is
        /// reused: a shorter layout written after a longer one must not keep the old tail, or
        /// Equals and GetHashCode would still see it. The total must stay within 48 bytes, and no
        /// overload passes more than three ints and two Guids.
        /// </summary>
        private void CopyToKeyData(LinkedObjectsForProductGroups Type, int? Int1, int? Int2, int? Int3, Guid? Guid1, Guid? Guid2)
        {
            int Pos;

            // The type always fills bytes 0 to 3. BitConverter follows the platform's byte order,
            // so the exact bytes depend on the machine's endianness.
            Array.Copy(BitConverter.GetBytes((Int32)Type), 0, KeyData, 0, 4);

            Pos = 4;
            if (Int1.HasValue)
            {
                Array.Copy(BitConverter.GetBytes((Int32)Int1), 0, KeyData, Pos, 4);
                Pos += 4;
            }

            if (Int2.HasValue)
            {
                Array.Copy(BitConverter.GetBytes((Int32)Int2), 0, KeyData, Pos, 4);
                Pos += 4;
            }

            if (Int3.HasValue)
            {
                Array.Copy(BitConverter.GetBytes((Int32)Int3), 0, KeyData, Pos, 4);
                Pos += 4;
            }

            if (Guid1.HasValue)
            {
                // Guid.ToByteArray returns 16 bytes, hence the step of 16.
                Array.Copy(Guid1.Value.ToByteArray(), 0, KeyData, Pos, 16);
                Pos += 16;
            }

            if (Guid2.HasValue)
            {
                Array.Copy(Guid2.Value.ToByteArray(), 0, KeyData, Pos, 16);
                Pos += 16;
            }

            // Pos is the number of bytes written so far; everything after it is cleared.
            while (Pos < KEY_DATA_SIZE)
            {
                KeyData[Pos++] = 0;
            }
        }

        /// <summary>
        /// Mixes the 48 bytes into three 32-bit accumulators, 12 bytes at a time, and returns the
        /// last one. Pos is advanced twice inside the body and once by the loop header, so each
        /// pass reads offsets Pos, Pos+4 and Pos+8 and the next pass starts 12 bytes later: 0, 12,
        /// 24 and 36, four passes in all, with the last read covering bytes 44 to 47.
        /// </summary>
        public override int GetHashCode()
        {
            // All three accumulators start from the same constant. The uint arithmetic below wraps
            // on overflow in the default unchecked context.
            uint a = 0x9e3779b9,
                 b = 0x9e3779b9,
                 c = 0x9e3779b9;

            int Pos;

            for (Pos = 0; Pos < KEY_DATA_SIZE; Pos += 4)
            {
                a += BitConverter.ToUInt32(KeyData, Pos);
                Pos += 4;
                b += BitConverter.ToUInt32(KeyData, Pos);
                Pos += 4;
                c += BitConverter.ToUInt32(KeyData, Pos);

                // Each step subtracts, XORs with a rotated copy of another accumulator and adds.
                // The expression c << 4 | c >> 28 is a left rotation by 4, because shifts bind
                // tighter than |. Together the steps stir each block's bits across the three
                // values before the next block is added.
                a -= c; a ^= c << 4 | c >> 28; c += b;
                b -= a; b ^= a << 6 | a >> 26; a += c;
                c -= b; c ^= b << 8 | b >> 24; b += a;
                a -= c; a ^= c << 16 | c >> 16; c += b;
                b -= a; b ^= a << 19 | a >> 13; a += c;
                c -= b; c ^= b << 4 | b >> 28; b += a;
            }

            // Reinterprets the bits of c as a signed int, the same as an unchecked cast; a and b
            // affect the result only through c.
            return BitConverter.ToInt32(BitConverter.GetBytes(c), 0);
        }

        /// <summary>
        /// Two keys are equal when all 48 bytes match, which agrees with GetHashCode hashing the
        /// same bytes. obj must be a non-null ProductGroupKey: the direct cast throws
        /// InvalidCastException for another type, and reading KeyData throws NullReferenceException
        /// for null.
        /// </summary>
        public override bool Equals(object obj)
        {
            byte[] OtherKeyData = ((ProductGroupKey)obj).KeyData;
            bool Ret = true;

            // The loop stops at the first differing byte.
            for (int ctr = 0; ctr < KEY_DATA_SIZE; ctr++)
            {
                if (OtherKeyData[ctr] != KeyData[ctr])
                {
                    Ret = false;
                    break;
                }
            }

            return Ret;
        }
    }
}

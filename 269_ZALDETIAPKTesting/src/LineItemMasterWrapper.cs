/*
 * Pairs a line item master with a quote number, both fixed at construction. Two wrappers are equal
 * when the item's display number and the quote number match, and the hash code uses the same two
 * values so hashed collections agree with Equals.
 */
using System;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.PKTesting
{
    public class LineItemMasterWrapper : IEquatable<LineItemMasterWrapper>
    {
        private clsLineItemMaster m_oLineItemMaster;
        private string m_sQuoteNumber;

        public LineItemMasterWrapper(clsLineItemMaster LIM, string quoteNumber)
        {
            m_oLineItemMaster = LIM;
            m_sQuoteNumber = quoteNumber;
        }
        public clsLineItemMaster LineItemMaster
        {
            get
            {
                return m_oLineItemMaster;
            }
        }

        public string QuoteNumber
        {
            get
            {
                return m_sQuoteNumber;
            }
        }

        public override bool Equals(object obj)
        {
            if (obj is LineItemMasterWrapper)
            {
                return Equals((LineItemMasterWrapper)obj);
            }
            // Any argument that is not a wrapper, null included, goes to object's reference
            // comparison, which returns false.
            return base.Equals(obj);
        }

        public bool Equals(LineItemMasterWrapper other)
        {
            return this.LineItemMaster.NumberForDisplay == other.LineItemMaster.NumberForDisplay
                && this.QuoteNumber == other.QuoteNumber;
        }

        public override int GetHashCode()
        {
            // The separator keeps, for example, number 1 with quote "23" apart from number 12 with
            // quote "3".
            return (this.LineItemMaster.NumberForDisplay.ToString() + "|" + this.QuoteNumber).GetHashCode();
        }
    }
}

/*
 * An immutable pair of a unit configuration hash code and its check digit, set once in the
 * constructor.
 */
using System;

namespace FENMERO.UnitConfigurationDataAccess
{
    internal class UnitConfigurationHashCode
    {
        public UnitConfigurationHashCode(string hashCode, int checkDigit)
        {
            HashCode = hashCode;
            CheckDigit = checkDigit;
        }

        public string HashCode { get; }

        public int CheckDigit { get; }
    }
}

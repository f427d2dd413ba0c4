using System;
using CommonLibraryResources;

namespace ZALDETIA.CommonLibrary {
    /// <summary>Provides a bool implementation where the ToString returns a localizable value of True or False as indicated by the internal Value bool and the UseYesNoInsteadOfTrueFalse</summary>
    public class LocalizableBooleanForUI : IConvertible {

        /// <summary>
        /// Both fields are set only in the constructor, so every instance is immutable.
        /// </summary>
        private bool m_oValue;
        private bool m_oUseYesNoInsteadOfTrueFalse;

        #region Public Properties

        public bool Value { get { return m_oValue; } }

        /// <summary>Boolean indicating if Yes or No should be returned or True or False</summary>
        public bool UseYesNoInsteadOfTrueFalse { get { return m_oUseYesNoInsteadOfTrueFalse; } }

        #endregion Public Properties

        /// <summary>Private constructor for LocalizableBooleanForUI</summary>
        /// <param name="InitialValue">The inital value of the underlying boolean value</param>
        /// <param name="InitialUseYesNoInsteadOfTrueFalse">The if this value should use Yes and No in place of True and False</param>
        private LocalizableBooleanForUI(Boolean InitialValue, Boolean InitialUseYesNoInsteadOfTrueFalse) {
            m_oValue = InitialValue;
            m_oUseYesNoInsteadOfTrueFalse = InitialUseYesNoInsteadOfTrueFalse;
        }

        /// <summary>Overridden ToString to return Localized Yes/No/True/False strings</summary>
        public override string ToString() {
            // The text is looked up at call time, so it follows whatever resource culture is in
            // effect when the value is shown.
            if (this.Value) {
                return UseYesNoInsteadOfTrueFalse ? Strings.LocalizedBooleanYesValue : Strings.LocalizedBooleanTrueValue;
            } else {
                return UseYesNoInsteadOfTrueFalse ? Strings.LocalizedBooleanNoValue : Strings.LocalizedBooleanFalseValue;
            }
        }

        #region Static Fields

        /// <summary>
        /// These fields are public and not readonly, so reassigning one changes it for every user.
        /// </summary>
        public static LocalizableBooleanForUI Yes = new LocalizableBooleanForUI(true, true);
        public static LocalizableBooleanForUI No = new LocalizableBooleanForUI(false, true);
        public static LocalizableBooleanForUI True = new LocalizableBooleanForUI(true, false);
        public static LocalizableBooleanForUI False = new LocalizableBooleanForUI(false, false);

        #endregion Static Fields

        #region Operators

        public static explicit operator Boolean(LocalizableBooleanForUI ToConvert) {
            // Casting a null reference throws a NullReferenceException.
            return ToConvert.Value;
        }

        #endregion Operators


        #region IConvertible Members

        /// <summary>Converts the value of the current LocalizableBooleanForUI object to an equivalent 
        /// Boolean value.</summary>
        /// <param name="provider">An IFormatProvider interface implementation.</param>
        /// <returns>A Boolean value equivalent to the value of the current LocalizableBooleanForUI object.</returns>
        public bool ToBoolean(IFormatProvider provider) {
            return this.Value;
        }

        /// <summary>Converts the value of the current LocalizableBooleanForUI object to its equivalent 
        /// string representation using the specified culture-specific format information.</summary>
        /// <param name="provider">An IFormatProvider interface implementation.</param>
        /// <returns>A string representation of value of the current LocalizableBooleanForUI object.</returns>
        public string ToString(IFormatProvider provider) {
            return this.ToString();
        }

        /// <summary>
        /// Only ToBoolean and ToString are supported; every other conversion, including
        /// GetTypeCode, throws InvalidCastException.
        /// </summary>
        public TypeCode GetTypeCode() {
            throw new InvalidCastException();
        }

        public byte ToByte(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public char ToChar(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public DateTime ToDateTime(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public decimal ToDecimal(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public double ToDouble(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public short ToInt16(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public int ToInt32(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public long ToInt64(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public sbyte ToSByte(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public float ToSingle(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public object ToType(Type conversionType, IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public ushort ToUInt16(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public uint ToUInt32(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        public ulong ToUInt64(IFormatProvider provider) {
            throw new InvalidCastException();
        }

        #endregion
    }
}

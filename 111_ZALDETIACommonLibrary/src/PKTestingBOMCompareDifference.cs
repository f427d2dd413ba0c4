/*
 * Holds one difference found by BomCompareHelper. It gives value equality over all nine
 * properties, so that a HashSet drops repeated differences, and a versioned binary form for the
 * WELLERIABinarySerialization base class. Which properties are filled depends on the error type:
 * part entries set PartName, for example, while line and window entries leave every string null.
 */
using System;
using System.Reflection;
using System.Text;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class PKTestingBOMCompareDifference : WELLERIABinarySerialization
    {
        /// <summary>
        /// This is written first by GetBinarySerialization and must match exactly on load, so
        /// changing it makes data written under any other value fail to load.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        public PKTestingBOMCompareDifference()
        {
        }
        /// <summary>
        /// Stores the arguments as given, nulls included, with no validation or trimming.
        /// </summary>
        public PKTestingBOMCompareDifference(PKTestingBOMCompareErrorType errorType, bool isOnCommon,string parentAssemblyName, string assemblyName, string partName, string instructionName, string propertyName, string previousValue, string currentValue)
        {
            ErrorType = errorType;
            IsOnCommon = isOnCommon;
            ParentAssemblyName = parentAssemblyName;
            AssemblyName = assemblyName;
            PartName = partName;
            InstructionName = instructionName;
            PropertyName = propertyName;
            PreviousValue = previousValue;
            CurrentValue = currentValue;
        }

        public PKTestingBOMCompareErrorType ErrorType { get; set; }
        public string AssemblyName { get; set; }
        public string PartName { get; set; }
        public string InstructionName { get; set; }
        public string PropertyName { get; set; }
        public string PreviousValue { get; set; }
        public string CurrentValue { get; set; }
        public string ParentAssemblyName { get; set; }
        public bool IsOnCommon { get; set; }

        /// <summary>
        /// Builds a delimited string from the error type, each non-empty string property and
        /// IsOnCommon, then hashes it. Null and empty strings are both skipped, so they hash alike
        /// even though Equals tells them apart. This still keeps the rule that equal objects share
        /// a hash.
        /// </summary>
        public override int GetHashCode()
        {            
            StringBuilder compositeString = new StringBuilder();
            string delimiter = "@#$";
            compositeString.Append(ErrorType.ToString() + delimiter);
            if (!String.IsNullOrEmpty(AssemblyName))
            {
                compositeString.Append(AssemblyName + delimiter);
            }
            if (!String.IsNullOrEmpty(PartName))
            {
                compositeString.Append(PartName + delimiter);
            }
            if (!String.IsNullOrEmpty(InstructionName))
            {
                compositeString.Append(InstructionName + delimiter);
            }
            if (!String.IsNullOrEmpty(PropertyName))
            {
                compositeString.Append(PropertyName + delimiter);
            }
            if (!String.IsNullOrEmpty(PreviousValue))
            {
                compositeString.Append(PreviousValue + delimiter);
            }
            if (!String.IsNullOrEmpty(CurrentValue))
            {
                compositeString.Append(CurrentValue + delimiter);
            }
            if (!String.IsNullOrEmpty(ParentAssemblyName))
            {
                compositeString.Append(ParentAssemblyName + delimiter);
            }
            compositeString.Append(IsOnCommon + delimiter);
            // string.GetHashCode is not guaranteed to be stable across processes or runtimes, so
            // this value suits in-memory sets and dictionaries only.
            return compositeString.ToString().GetHashCode();
        }

        /// <summary>
        /// Equal only to another PKTestingBOMCompareDifference whose properties all match, with
        /// string properties compared ordinally and case-sensitively.
        /// </summary>
        public override bool Equals(object obj)
        {
            PKTestingBOMCompareDifference other = obj as PKTestingBOMCompareDifference;
            if (other != null)
            {
                if (ErrorType == other.ErrorType &&
                    AssemblyName == other.AssemblyName &&
                    PartName == other.PartName &&
                    InstructionName == other.InstructionName &&
                    PropertyName == other.PropertyName &&
                    PreviousValue == other.PreviousValue &&
                    CurrentValue == other.CurrentValue &&
                    ParentAssemblyName == other.ParentAssemblyName &&
                    IsOnCommon == other.IsOnCommon)
                    return true;
                else
                    return false;
            }
            else
                return false;
        }

        #region Serialization

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //Version Number for Serialization. 
            writer.WriteOptimized((short)PKTestingBOMCompareDifference.m_iBinarySerializeVersion);
            // Fields are written in a fixed order that LoadBinarySerialization reads back one for
            // one. Reordering, adding or removing a field here needs the same change there and a
            // new version number.
            writer.Write(AssemblyName);
            writer.Write(CurrentValue);
            writer.WriteOptimized((int)ErrorType);
            writer.Write(InstructionName);
            writer.Write(IsOnCommon);
            writer.Write(ParentAssemblyName);
            writer.Write(PartName);
            writer.Write(PreviousValue);
            writer.Write(PropertyName);
            return (SerializationWriter.ReturnData(writer, CalledFromParent));
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Any version other than the current one throws before any field is read.
            short iVersionNumber = reader.ReadOptimizedInt16();
            if (iVersionNumber != PKTestingBOMCompareDifference.m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            AssemblyName = reader.ReadString();
            CurrentValue = reader.ReadString();
            ErrorType = (PKTestingBOMCompareErrorType)reader.ReadOptimizedInt32();
            InstructionName = reader.ReadString();
            IsOnCommon = reader.ReadBoolean();
            ParentAssemblyName = reader.ReadString();
            PartName = reader.ReadString();
            PreviousValue = reader.ReadString();
            PropertyName = reader.ReadString();
            // The reader is closed only when this object was loaded on its own; when
            // CalledFromParent is true, it is left open for the caller.
            if (!CalledFromParent) reader.Close();
        }


        #endregion
    }
}

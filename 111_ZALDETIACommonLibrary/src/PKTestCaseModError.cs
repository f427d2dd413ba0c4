using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// General object use to hold information about modifiers when comparing the results of
    /// price mods during a pk test.
    /// </summary>
    public class PKTestCaseModError : WELLERIABinarySerialization
    {

        #region Variable Declarations

        /// <summary>
        /// The version check on load compares against this value, so changing it rejects all
        /// earlier data.
        /// </summary>
        private Int16 m_iBinarySerializeVersion = 1; //( Intial Version, )
        #endregion

        #region Constructors

        /// <summary>
        /// default constructor
        /// </summary>
        public PKTestCaseModError() { } 

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="modName"></param>
        /// <param name="previousValue"></param>
        /// <param name="currentValue"></param>
        /// <param name="pkTestID"></param>
        public PKTestCaseModError(string modName, double previousValue, double currentValue, int pkTestID)
        {
            // PreviousValue is the reference value and CurrentValue the one produced by the
            // current run.
            this.ModName = modName;
            this.PreviousValue = previousValue;
            this.CurrentValue = currentValue;
            this.PKTestID = pkTestID;
        }
        #endregion

        #region Properties

        /// <summary>
        /// General Variable used to indicate the name of the mod that was compared.
        /// </summary>
        public string ModName { get; set; }

        /// <summary>
        /// General Variable used to indicate the target value
        /// </summary>
        public double PreviousValue { get; set; }

        /// <summary>
        /// General variable used to indicate the actual value
        /// </summary>
        public double CurrentValue { get; set; }

        /// <summary>
        /// General variable used to indicate the associated Test ID
        /// </summary>
        public int PKTestID { get; set; }

        #endregion

        #region Methods

        /// <summary>
        /// Gets the binary serialization byte array.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="CalledFromParent">TRUE if the root object of this object is calling to get a byte array.
        /// FALSE if discreet object calls to get a byte array.</param>
        /// <returns></returns>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // The write order is CurrentValue, ModName, PKTestID, PreviousValue, and the load must
            // match it.
            writer.Write(this.CurrentValue);
            writer.Write(this.ModName);
            writer.Write(this.PKTestID);
            writer.Write(this.PreviousValue);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loads the binary serialization.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="CalledFromParent">TRUE if the object calling this function is the parent.
        /// FALSE if this object is called outside the assembly.</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            /* Get Version */
            Int16 iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            // Unlike its sibling classes, this load never closes the reader, even when called
            // standalone.
            this.CurrentValue = reader.ReadDouble();
            this.ModName = reader.ReadString();
            this.PKTestID = reader.ReadInt32();
            this.PreviousValue = reader.ReadDouble();
        }

        #endregion
    }
}

using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.BeforeRunPKTest"/> programming point.
    /// </summary>
    public class BeforeRunPKTestParameters : BaseProgrammingPointParams
    {
        /// <summary>
        /// gets or sets the test class, that is going to run the test
        /// </summary>
        public CommonLibrary.PkTestingClass TestClass { get; set; }

        /// <summary>
        /// gets or sets the PKTestList
        /// </summary>
        public CommonLibrary.PKTestList Tests { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="testClass"></param>
        /// <param name="tests"></param>
        public BeforeRunPKTestParameters(clsApplicationObject appObject, CommonLibrary.PkTestingClass testClass, CommonLibrary.PKTestList tests)
            : base(appObject)
        {
            // Both objects are stored by reference, so a hook can change the test list that the
            // test class will run.
            this.TestClass = testClass;
            this.Tests = tests;
        }
    }
}

using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace WeltaRia.WebCommon
{
    /// <summary>
    /// Describes one configurator to the web services. It is a struct, so a copy shares the same
    /// dictionary instance through BrandPKVersionInformation.
    /// </summary>
    [Serializable]
    [DataContract]
    public struct ConfiguratorStruct
    {
        [DataMember ]
        public Guid ConfiguratorID;
        [DataMember]
        public string ConfiguratorName;
        [DataMember]
        public string AssemblyName;
        [DataMember]
        public string ClassName;
        [DataMember]
        public DateTime LastUpdateCheck;
        [DataMember]
        public int TTL;
        [DataMember]
        public int VersionNumber;
        [DataMember]
        public int PKVersion;
        [DataMember]
        public Guid Version;
        [DataMember]
        public string WorkingPath;
        /// <summary>
        /// Never set by the shown code, so it keeps its default of 0 unless a caller assigns it.
        /// </summary>
        [DataMember]
        public int ConfiguratorType;    // currently not set; Could be Server/ClientDLL/WebServicesDLL
        [DataMember]
        public string PKVersionXML;
        [DataMember]
        public int CompiledPKDLLType;  //x86 or x64
        [DataMember]
        public string SecondaryConfiguratorName;  //Used for dealer settings
        [DataMember]
        public string SecondaryClassName;  //Used for dealer settings
        
        /// <summary>
        /// This has no DataMember attribute, so the data contract serializer leaves it out. A
        /// client that receives this struct gets null here.
        /// </summary>
        private Dictionary<int, int> _brandPKVersionInformation;

        /// <summary>
        /// This dictionary has the latest version per brand ID.
        /// This dictionary is only used by the server.
        /// </summary>
        /// <example>
        /// Dictionary&lt;int, int&gt; _brandedPKVersionSetting = configuratorStruct.BrandPKVersionInformation;
        /// int _brandID = 11;
        /// int _pkVersionID = _brandedPKVersionSetting[_brandID];
        /// </example>
        public Dictionary<int, int> BrandPKVersionInformation
        {
            get
            {
                return _brandPKVersionInformation;
            }
            set
            {
                _brandPKVersionInformation = value;
            }
        }
    }
}

/*
 * Pairs a PKTest with a ConfiguratorTypes value through plain get/set properties, and declares an
 * ArrayList subclass that adds no members of its own.
 */
using System;
using System.Windows.Forms;
using System.Xml.Serialization;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.PKTesting
{
    public class PKTestWrapper
    {

        private PKTest m_oPKTest;
        private ConfiguratorTypes m_eType;

        public PKTest PKTest
        {
            get { return m_oPKTest; }
            set { m_oPKTest = value; }
        }

        public ConfiguratorTypes Type
        {
            get { return m_eType; }
            set { m_eType = value; }
        }
    }

    /// <summary>
    /// Being an untyped ArrayList, it accepts any object, so entries come back as object and need a
    /// cast when read.
    /// </summary>
    public class PKTestWrapperList : System.Collections.ArrayList
    {

    }
}

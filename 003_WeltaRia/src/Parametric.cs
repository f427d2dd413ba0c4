/*
 * Implements AParametric as a settable holder for a parametric object's position, library, glass
 * lists, configuration, user and client info. AddParameter appends typed items to a public
 * parameter list. Clone does not copy this object field by field. It asks the library's data
 * access for a new instance by class and moniker, then assigns only the glass, stained glass and
 * X/Y values. DrawMe and DrawMeLayers return null here, so this type yields no drawing output of
 * its own.
 */
using System;
using WeltaRia;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl.Primes;
using ZALDETIA.PKError;
using ZALDETIA.User;
using System.Collections;

namespace WeltaRia
{
    public class Parametric : AParametric
    {

        private int m_X;

        private int m_Y;
        /// <summary>
        /// Parameter items in the order AddParameter appended them; duplicate names are not
        /// checked, and Clone does not carry this list over.
        /// </summary>
        public ParametricItemList m_AL;

        /// <summary>
        /// Used by the parameterless Clone, so LibraryObject must be set first; with it null, Clone
        /// dereferences library.DataAccess and throws NullReferenceException.
        /// </summary>
        private MIREVELLibrary libraryobject;
        private GlassList oglass;
        private AStainedGlass oStainedGlass;
        private ConfigNameValue vConfigNameValues = null;
        private clsUser oUser;
        private ClientInfo oClientInfo;

        private bool bDebugMode;

        private string sClass;
        private string sMoniker;
        private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;

        private ParadigmPerformanceList ppl;

        /// <summary>
        /// Position starts at (0, 0) with an empty parameter list; every other reference stays null
        /// until a caller assigns it.
        /// </summary>
        public Parametric()
        {
            m_X = 0;
            m_Y = 0;

            m_AL = new ParametricItemList();

        }

        public override String Class
        {
            get
            {
                return sClass;
            }
            set
            {
                sClass = value;
            }
        }

        public override String Moniker
        {
            get
            {
                return sMoniker;
            }
            set
            {
                sMoniker = value;
            }
        }

        public sealed override Object Clone()
        {
            return Clone(libraryobject);
        }
        /// <summary>
        /// The instance comes from GetParametricClass(sClass, sMoniker), so Class and Moniker must
        /// be set before cloning. Parameters, config, user, client info and the debug and remote
        /// flags are not carried to the result.
        /// </summary>
        public sealed override AParametric Clone(MIREVELLibrary library)
        {
            // The cast throws InvalidCastException if the data access returns something that is
            // not an AParametric.
            AParametric op = (AParametric)library.DataAccess.GetParametricClass(sClass, sMoniker);
            op.glass = glass;
            op.StainedGlassObj = StainedGlassObj;
            op.X = X;
            op.Y = Y;
            return op;
        }

        public sealed override object ParadigmPlusAppConfig
        {
            get
            {
                return m_oParadigmPlusAppConfig;
            }
            // Any non-null value must be a ParadigmPlusAppConfig or the cast throws; null clears
            // the field.
            set
            {
                if (value != null)
                { m_oParadigmPlusAppConfig = (ParadigmPlusAppConfig)value; }
                else
                { m_oParadigmPlusAppConfig = null; }
            }
        }

        /// <summary>
        /// Read-only typed view of the same field the object-typed property sets.
        /// </summary>
        public sealed override ParadigmPlusAppConfig ParadigmPlusAppConfigTyped
        {
            get
            {
                return m_oParadigmPlusAppConfig;
            }
        }
        public sealed override ParadigmPerformanceList paradigmPerformanceList {
            get { return ppl; }
            set { ppl = value; }
        }  

        public sealed override bool RemoteMode { get; set; }       

        public sealed override bool DebugMode
        {
            get { return bDebugMode; }
            set { bDebugMode = value; }
        }
        public override int X
        {
            get
            {
                return m_X;
            }
            set
            {
                m_X = value;
            }
        }
        public override int Y
        {
            get
            {
                return m_Y;
            }
            set
            {
                m_Y = value;
            }
        }


        public override System.Collections.ArrayList DrawMe()
        {
            return null;
        }
        public override ClientInfo clientInfo
        {
            get
            {
                return oClientInfo;
            }
            set
            {
                oClientInfo = value;
            }
        }
        public override System.Collections.ArrayList DrawMeLayers(ref System.Collections.ArrayList oALLayers)
        {
            return null;
        }
        public override ConfigNameValue ConfigNameValues
        {
            get
            {
                return vConfigNameValues;
            }
            set
            {
                vConfigNameValues = value;
            }
        }

        public override clsUser UserObject
        {
            get
            {
                return oUser;
            }
            set
            {
                oUser = value;
            }
        }


        public override MIREVELLibrary LibraryObject
        {
            get
            {
                return libraryobject;
            }
            set
            {
                libraryobject = value;
            }
        }
        public override GlassList glass
        {
            get
            {
                return oglass;
            }
            set
            {
                oglass = value;
            }
        }
        public override AStainedGlass StainedGlassObj
        {
            get
            {
                return oStainedGlass;
            }
            set
            {
                oStainedGlass = value;
            }
        }

        /// <summary>
        /// Stores both strings in a StringString item; the float field is left at its default.
        /// </summary>
        public override void AddParameter(String sA, String sB)
        {
            ParametricItem oAN = new ParametricItem();
            oAN.ItemType = ParametricItemType.StringString;
            oAN.sA = sA;
            oAN.sB = sB;
            m_AL.Add(oAN);
        }
        /// <summary>
        /// Stores the name and number in a StringFloat item; sB is left unset.
        /// </summary>
        public override void AddParameter(String s, float f)
        {
            ParametricItem oAN = new ParametricItem();
            oAN.ItemType = ParametricItemType.StringFloat;
            oAN.sA = s;
            oAN.f = f;
            m_AL.Add(oAN);
        }

    }

}

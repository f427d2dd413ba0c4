/*
 * Rebuilds the VB script text stored in PKLibrary records of the rules database, as chosen by the
 * options passed to the constructor. GenerateScript runs each enabled section in a fixed order.
 * Each section asks a specialised generator for a list of script components or for finished text:
 * simple-rule, BOM, pricing, drawing, or the TELDATOR scene. The result goes to a save method,
 * which reads the record, merges or replaces its Script field and writes it back through a data
 * adapter. ModifyScript merges one component at a time by finding its signature line and the
 * matching End keyword, so the order of components matters. Progress and errors from this class
 * and from the sub-generators are relayed through the StatusMessage event.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.TELDATORCore.Elements.Scene;
using System.Data.SqlClient;
using System.Data;
using System.CodeDom;
using System.CodeDom.Compiler;
using Microsoft.VisualBasic;
using System.IO;
using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORCore.Elements.Model;
using WeltaRia;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class ScriptGenerator
    {
        #region Private Constants
        /// <summary>
        /// Primary keys of PKLibrary rows. The three filter constants share row 105 and the two
        /// default constants share row 115, so those sections merge into the same Script field.
        /// </summary>
        private const Int32 LIBID_WINDOWFILTER = 105;
        private const Int32 LIBID_GAFILTER = 105;
        private const Int32 LIBID_GAGPFILTER = 105;
        
        private const Int32 LIBID_WRAPFILTER = 110;

        private const Int32 LIBID_WINDOWDEFAULT = 115;
        private const Int32 LIBID_GADEFAULT = 115;

        private const Int32 LIBID_WINDOWTRANSFORM = 120;

        private const Int32 LIBID_PRICING = 135;

        private const Int32 LIBID_BOM = 140;

        private const Int32 LIBID_EDMLCLASSES = 145;

        private const Int32 LIBID_DRAWING = 150;
        #endregion

        #region Event Structures
        /// <summary>
        /// Carries one status line, fixed at construction.
        /// </summary>
        public class StatusMessageEventArgs : EventArgs
        {
            private string m_sMsg;

            public StatusMessageEventArgs(string Message)
            {
                m_sMsg = Message;
            }

            public string Message
            {
                get { return m_sMsg; }
            }
        }
        public delegate void StatusMessageHandler(object caller, StatusMessageEventArgs args);
        #endregion

        #region Events
        /// <summary>
        /// Raised for every progress line, including blank separator lines, and for an exception's
        /// message and stack trace on failure. With no subscribers, the messages are dropped.
        /// </summary>
        public event StatusMessageHandler StatusMessage;
        #endregion

        #region Private Variables
        /// <summary>
        /// Connection string for every database read and write, possibly with a connection timeout
        /// appended by the constructor.
        /// </summary>
        private string m_sPPlusConn;
        #endregion

        #region Public Properties
        /// <summary>
        /// Flags that choose which sections GenerateScript runs. The pricing generator also
        /// receives them.
        /// </summary>
        private GenerateScriptOptions m_oOptions;
        #endregion

        #region Constructors/Destructors
        /// <summary>
        /// The builder parses the string only to read its timeout. If that timeout equals the
        /// default of a freshly created builder, the longer timeout is appended as text. A string
        /// that sets the default value explicitly is treated like one that omits it. A malformed
        /// string makes the builder throw here.
        /// </summary>
        public ScriptGenerator(string ParadigmPlusConnectionStringSQL, GenerateScriptOptions options)
        {
            m_sPPlusConn = ParadigmPlusConnectionStringSQL;
            //append connection timeout if missing
            SqlConnectionStringBuilder csb = new SqlConnectionStringBuilder(m_sPPlusConn);
            if (csb.ConnectTimeout == new SqlConnectionStringBuilder().ConnectTimeout) //default
            {
                m_sPPlusConn += ";connection timeout=240"; //set longer connection timeout due to complexcircuits         
            }
            m_oOptions = options;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Returns true when every enabled section finishes, or false after the first exception,
        /// whose message and stack trace are reported; the later sections are then skipped. Each
        /// save commits on its own connection, so rows written before the failure keep their new
        /// text.
        /// </summary>
        public bool GenerateScript()
        {
            bool bSuccess = true;

            // Created before any section because the window, grille-app and wrapping sections all
            // use it, and its StandardPKVersion is needed for sParams.
            SimpleRuleScriptGenerator SGen = new SimpleRuleScriptGenerator(m_sPPlusConn);
            SGen.StatusMessage += ThrowMessageEvent;
            string sPKVersion = SGen.StandardPKVersion;
            // An empty version gives null parameters, which are used only for the TELDATOR compile
            // unit. A non-empty version must parse as a Version. This line runs before the try
            // block, so a parse failure escapes GenerateScript instead of returning false.
            ScriptGenerationParameters sParams = string.IsNullOrEmpty(sPKVersion) ? null : new ScriptGenerationParameters(new Version(sPKVersion));
            
            ThrowMessageEvent("Starting Script Generation");
            ThrowMessageEvent("");
            try
            {

                #region BOM rules
                if (m_oOptions.GenerateAllBOM)
                {
                    BOMScriptGenerator SGen2 = new BOMScriptGenerator(m_sPPlusConn);
                    SGen2.StatusMessage += ThrowMessageEvent;

                    ThrowMessageEvent("Generating BOM exclusion rules");
                    ThrowMessageEvent("    Window assemblies");
                    // Only this first BOM save clears the row down to an empty first class. Every
                    // later BOM component merges into what it leaves, so this call must stay
                    // first.
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWindowAssemblyExclusionScript(), true);
                    ThrowMessageEvent("    Window assembly instructions");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWindowAssmInstrExclusionScript());
                    ThrowMessageEvent("    Window parts");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWindowPartExclusionScript());
                    ThrowMessageEvent("    Window part instructions");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWindowPartInstrExclusionScript());
                    ThrowMessageEvent("    Window routing codes");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWindowRoutingCodeExclusionScript());

                    ThrowMessageEvent("    Wrapping assemblies");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWrappingAssemblyExclusionScript());
                    ThrowMessageEvent("    Wrapping assembly instructions");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWrappingAssmInstrExclusionScript());
                    ThrowMessageEvent("    Wrapping parts");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWrappingPartExclusionScript());
                    ThrowMessageEvent("    Wrapping part instructions");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWrappingPartInstrExclusionScript());
                    ThrowMessageEvent("    Wrapping routing codes");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWrappingRoutingCodeExclusionScript());

                    ThrowMessageEvent("Generating BOM value rules");
                    ThrowMessageEvent("    Window assembly instructions");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWindowAssmInstrValueScript());
                    ThrowMessageEvent("    Window part codes");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWindowPartCodeScript());
                    ThrowMessageEvent("    Window part values");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWindowPartValueScript());
                    ThrowMessageEvent("    Window part instructions");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWindowPartInstrValueScript());


                    ThrowMessageEvent("    Wrapping assembly instructions");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWrappingAssmInstrValueScript());
                    ThrowMessageEvent("    Wrapping part codes");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWrappingPartCodeScript());
                    ThrowMessageEvent("    Wrapping part values");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWrappingPartValueScript());
                    ThrowMessageEvent("    Wrapping part instructions");
                    SaveToPKLibrary(LIBID_BOM, SGen2.GenerateWrappingPartInstrValueScript());
                }
                #endregion

                #region Pricing rules
                if (m_oOptions.GenerateAllPricing)
                {
                    PricingScriptGenerator SGen3 = new PricingScriptGenerator(m_sPPlusConn, m_oOptions);
                    SGen3.StatusMessage += ThrowMessageEvent;

                    ThrowMessageEvent("Generating pricing");
                    // Pricing also clears its row first, then merges every component from the
                    // single generated list.
                    SaveToPKLibrary(LIBID_PRICING, SGen3.GeneratePricingScript(), true);
                }
                #endregion
                #region Drawing rules
                if (m_oOptions.GenerateAllDrawing)
                {
                    DrawingScriptGenerator SGen4 = new DrawingScriptGenerator(m_sPPlusConn);
                    SGen4.StatusMessage += ThrowMessageEvent;

                    ThrowMessageEvent("Generating drawing");
                    List<SetParametricDrawingRule> SPRules = new List<SetParametricDrawingRule>();
                    // Each SwitchDrawingParametric rule is cast to SetParametricDrawingRule. A
                    // rule of any other class throws InvalidCastException, which the catch
                    // reports.
                    foreach (ADrawingRule aRule in ADrawingRule.GetAllFromDatabase(m_sPPlusConn, SimpleRuleTypes.SwitchDrawingParametric))
                    {
                        SetParametricDrawingRule sRule = (SetParametricDrawingRule)aRule;
                        SPRules.Add(sRule);
                    }

                    List<SetParameterValueDrawingRule> SVRulesArray = new List<SetParameterValueDrawingRule>();
                    foreach (ADrawingRule aRule in ADrawingRule.GetAllFromDatabase(m_sPPlusConn, SimpleRuleTypes.SetDrawingParameterValue))
                    {
                        SetParameterValueDrawingRule sRule = (SetParameterValueDrawingRule)aRule;
                        SVRulesArray.Add(sRule);
                    }
                    // Groups the value rules by the BackendName of their parameter's assigned
                    // parametric, keeping database order within each list. For example, two rules
                    // on parametric "Arch" end up in one list under the key "Arch".
                    Dictionary<string, List<SetParameterValueDrawingRule>> SVRules = new Dictionary<string, List<SetParameterValueDrawingRule>>();
                    foreach (SetParameterValueDrawingRule sRule in SVRulesArray)
                    {
                        if (!SVRules.ContainsKey(sRule.Parameter.AssignedParametric.BackendName))
                            SVRules.Add(sRule.Parameter.AssignedParametric.BackendName, new List<SetParameterValueDrawingRule>());
                        SVRules[sRule.Parameter.AssignedParametric.BackendName].Add(sRule);
                    }

                    // The drawing generator builds a compile unit, renders it and saves it itself.
                    // A false result is turned into an exception so that the catch reports it and
                    // the method returns false.
                    if (!SGen4.SaveToLibrary(SGen4.GenerateDrawingScript(SGen4.GenerateGeneratedDrawingScriptCompileUnit(SPRules, SVRules))))
                        throw new Exception("Could not save the generated script to the database.  Please ensure that the connection string is correct and that PKLibrary " + LIBID_DRAWING.ToString() + " exists.");                

                }
                #endregion

                #region TELDATOR model definitions
                if (m_oOptions.GenerateTELDATORModels)
                {
                    ThrowMessageEvent("Generating TELDATOR definitions");
                    
                    SqlConnection cn = new SqlConnection(m_sPPlusConn);
                    GenericScene grilleScene = new GenericScene();
                    // Load both simple and complex models
                    CoreRoutines.LoadSimpleModelsFromDB(grilleScene.Models, cn);
                    // Complex models load after the simple ones because the complex loader is
                    // handed the Models collection that the simple load fills.
                    CoreRoutines.LoadComplexModelsFromDB(grilleScene.ComplexModels, cn, grilleScene.Models);
                    
                    StringWriter itw = new StringWriter();
                    // Renders the scene as VB text using C-style bracing.
                    CodeDomProvider cp = new VBCodeProvider();
                    CodeGeneratorOptions cgo = new CodeGeneratorOptions();
                    cgo.BracingStyle = "C";
                    cp.GenerateCodeFromCompileUnit(grilleScene.GenerateCompileUnit(sParams), itw, cgo);
                    string sScript = itw.ToString();
                    // Removes the Option Strict and Option Explicit lines from the generated text.
                    // Only these four exact spellings are matched.
                    sScript = sScript.Replace("Option Strict On", "");
                    sScript = sScript.Replace("Option Strict Off", "");
                    sScript = sScript.Replace("Option Explicit On", "");
                    sScript = sScript.Replace("Option Explicit Off", "");

                    // The TELDATOR classes overwrite the whole Script field; nothing is merged.
                    this.SaveRawScriptToPKLibrary(LIBID_EDMLCLASSES, sScript);
                }
                #endregion

                #region Window filtering rules
                if (m_oOptions.GenerateWindowQAFilters)
                {
                    ThrowMessageEvent("Generating window question filters");
                    // The window filters, the grille-app filters and the grille-app pattern
                    // filters all merge into row 105 without clearing. A rerun therefore replaces
                    // blocks by signature instead of starting from an empty class.
                    SaveToPKLibrary(LIBID_WINDOWFILTER, SGen.GenerateWindowFilterScript());
                }
                #endregion

                #region Window answer defaulting rules
                if (m_oOptions.GenerateWindowQADefaults)
                {
                    ThrowMessageEvent("Generating window question defaults");
                    SaveToPKLibrary(LIBID_WINDOWDEFAULT, SGen.GenerateWindowDefaultScript());
                }
                #endregion

                #region Window transformation rules
                if (m_oOptions.GenerateWindowTransforms)
                {
                    ThrowMessageEvent("Generating window template transforms");
                    SaveToPKLibrary(LIBID_WINDOWTRANSFORM, SGen.GenerateWindowTransformScript());
                }
                #endregion

                #region Grille app filtering rules
                if (m_oOptions.GenerateGrilleAppQAFilters)
                {
                    ThrowMessageEvent("Generating grille app question filters");
                    SaveToPKLibrary(LIBID_GAFILTER, SGen.GenerateGrilleAppFilterScript());
                    // Saved right after the grille-app filters into the same row, so both lists
                    // end up in one script.
                    SaveToPKLibrary(LIBID_GAGPFILTER, SGen.GenerateGrilleAppAndPatternFilteringScript());
                }
                #endregion

                #region Grille app answering defaults
                if (m_oOptions.GenerateGrilleAppQADefaults)
                {
                    ThrowMessageEvent("Generating grille app question defaults");
                    SaveToPKLibrary(LIBID_GADEFAULT, SGen.GenerateGrilleAppDefaultScript());
                }
                #endregion

                #region Wrapping filtering rules
                if (m_oOptions.GenerateWrapQAFilters)
                {
                    ThrowMessageEvent("Generating wrapping question filters");
                    SaveToPKLibrary(LIBID_WRAPFILTER, SGen.GenerateWrappingFilterScript());
                }
                #endregion

                ThrowMessageEvent("");
                ThrowMessageEvent("Script Generation Finished");
            }

            catch (Exception e)
            {
                ThrowMessageEvent(e.Message);
                ThrowMessageEvent(e.StackTrace);
                bSuccess = false;
            }

            finally
            {
                // Detaches this generator from the shared simple-rule generator whether generation
                // succeeded or failed.
                SGen.StatusMessage -= ThrowMessageEvent;
            }

            return bSuccess;
        }
        #endregion

        #region Dispose Pattern
        public void Dispose()
        {
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Merges into the existing script without clearing it first.
        /// </summary>
        private void SaveToPKLibrary(int PKLibID, List<ScriptComponent> SCs)
        {
            SaveToPKLibrary(PKLibID, SCs, false);
        }
        /// <summary>
        /// Reads one PKLibrary row by ID, repairs newlines and optionally clears the script. It
        /// then applies the components in list order, each seeing the previous result, and writes
        /// the row back. It throws ApplicationException when the row is missing or Script is NULL,
        /// and the connection is closed in every case.
        /// </summary>
        private void SaveToPKLibrary(int PKLibID, List<ScriptComponent> SCs, bool bClearScript)
        {
            SqlConnection cn = new SqlConnection(m_sPPlusConn);
            cn.Open();
            try
            {
                // ID is selected alongside Script because SqlCommandBuilder needs a key column to
                // derive the UPDATE command for this adapter.
                string Command = "SELECT ID, Script FROM PKLibrary WHERE ID = " + PKLibID.ToString();
                SqlCommand aCommand = new SqlCommand(Command, cn);
                SqlDataAdapter daS = new SqlDataAdapter(aCommand);
                System.Data.SqlClient.SqlCommandBuilder builder = new System.Data.SqlClient.SqlCommandBuilder(daS);

                DataSet aDataSet = new DataSet();
                daS.Fill(aDataSet, "PKLibrary");

                long lRecCount = aDataSet.Tables[0].Rows.Count;
                if (lRecCount == 0) throw new ApplicationException("PKLibrary record ID " + PKLibID.ToString() + " does not exist. Copy the record from the blank PK.");

                Object objScript = aDataSet.Tables[0].Rows[0]["Script"];

                string sScript;
                if (objScript == System.DBNull.Value) throw new ApplicationException("The Script field is empty for the PKLibrary ID " + PKLibID.ToString());
                sScript = (string)objScript;
                
                // If there are multiple platforms and the DB is developed on windows, script might be missing linebreaks
                sScript = SourceCodeHelper.FixNewlines(sScript);
                // Runs after the newline repair because ModifyScript matches signatures and End
                // keywords that end in Environment.NewLine.
                if (bClearScript)
                    sScript = ClearScript(sScript);
                foreach (ScriptComponent SC in SCs)
                {
                    sScript = ModifyScript(sScript, SC);
                }
                
                aDataSet.Tables[0].Rows[0]["Script"] = sScript;
                // Writes back only the modified row, using the command that the builder generated.
                daS.Update(aDataSet, "PKLibrary");
            }
            finally
            {
                cn.Close();
            }
        }
        /// <summary>
        /// Does the same lookup and checks as SaveToPKLibrary but replaces the Script value as a
        /// whole. The existing value must still be non-NULL even though it is discarded.
        /// </summary>
        private void SaveRawScriptToPKLibrary(int PKLibID, string Script)
        {
            SqlConnection cn = new SqlConnection(m_sPPlusConn);
            cn.Open();
            try
            {
                string Command = "SELECT ID, Script FROM PKLibrary WHERE ID = " + PKLibID.ToString();
                SqlCommand aCommand = new SqlCommand(Command, cn);
                SqlDataAdapter daS = new SqlDataAdapter(aCommand);
                SqlCommandBuilder builder = new SqlCommandBuilder(daS);

                DataSet aDataSet = new DataSet();
                daS.Fill(aDataSet, "PKLibrary");

                long lRecCount = aDataSet.Tables[0].Rows.Count;
                if (lRecCount == 0) throw new ApplicationException("PKLibrary record ID " + PKLibID.ToString() + " does not exist. Copy the record from the blank PK.");

                Object objScript = aDataSet.Tables[0].Rows[0]["Script"];
                if (objScript == System.DBNull.Value) throw new ApplicationException("The Script field is empty for the PKLibrary ID " + PKLibID.ToString());

                aDataSet.Tables[0].Rows[0]["Script"] = Script;
                daS.Update(aDataSet, "PKLibrary");
            }
            finally
            {
                cn.Close();
            }
        }
        /// <summary>
        /// Merges one component into the full script and returns the new text. Imports are
        /// prepended once. Other kinds are matched by their first line and then replaced or
        /// deleted, or inserted before the last End Class when absent.
        /// </summary>
        private string ModifyScript(string FullScript, ScriptComponent sc)
        {
            #region Import Statements
            if (sc.Type == ScriptComponentTypes.Import)
            {
                // Changes the component itself, so that both the containment test and the
                // prepended text end in a newline. The import is skipped if that line already
                // appears anywhere in the script.
                if (!sc.Script.EndsWith(Environment.NewLine))
                    sc.Script = sc.Script + Environment.NewLine;

                if (!FullScript.Contains(sc.Script))
                    FullScript = sc.Script + FullScript;

                return FullScript;
            }
            #endregion
            #region General Handling
            // The signature is the component's first line plus a newline. The component text must
            // contain a newline; otherwise IndexOf returns -1 and Substring throws.
            int iEndOfSignature = sc.Script.IndexOf(Environment.NewLine);
            string sSignature = sc.Script.Substring(0, iEndOfSignature) + Environment.NewLine;

            int iStart = FullScript.IndexOf(sSignature);
            if (iStart > 0)
            {
                string sKeyword;
                // The End keyword to search for depends on the component kind. Import was handled
                // above, and any other kind throws.
                switch (sc.Type)
                {
                    case ScriptComponentTypes.Class:
                        sKeyword = "End Class" + Environment.NewLine;
                        break;
                    case ScriptComponentTypes.Function:
                        sKeyword = "End Function" + Environment.NewLine;
                        break;
                    case ScriptComponentTypes.Region:
                        sKeyword = "#End Region" + Environment.NewLine;
                        break;
                    case ScriptComponentTypes.Subroutine:
                        sKeyword = "End Sub" + Environment.NewLine;
                        break;
                    default:
                        throw new ApplicationException("Unknown script component type " + sc.Type.ToString());
                }

                // The search starts after the signature, so the first matching End keyword closes
                // the block. For a Sub, the text from the signature through "End Sub" and its
                // newline is replaced, so the replacement must supply its own trailing newline.
                int iEnd = FullScript.IndexOf(sKeyword, iStart + sSignature.Length);
                if (iEnd < 0)
                {
                    // The End keyword may close the script with no newline after it.
                    sKeyword = sKeyword.TrimEnd();
                    iEnd = FullScript.IndexOf(sKeyword, iStart + sSignature.Length);
                }

                string sBefore = FullScript.Substring(0, iStart); ;
                string sAfter = FullScript.Substring(iEnd + sKeyword.Length);
                // Delete drops the whole block, including its End line. Otherwise the component
                // text takes its place.
                if (sc.Delete)
                    FullScript = sBefore + sAfter;
                else
                    FullScript = sBefore + sc.Script + sAfter;
            }
            else
            {
                // A block that is not found while Delete is set leaves the script unchanged.
                if (!sc.Delete)
                {
                    // Insert before last End Class.
                    // This will break if there is not a class already in the script!  
                        
                    string sToFind = "End Class";
                    // New blocks are inserted just before the last End Class, followed by an extra
                    // newline.
                    int iLoc = FullScript.LastIndexOf(sToFind);
                    FullScript = FullScript.Insert(iLoc, sc.Script + Environment.NewLine);
                }
            }

            return FullScript;
            #endregion
        }
        /// <summary>
        /// Keeps the text before the index returned by IndexOfInsideFirstClass and closes the class
        /// again, dropping everything after that index. Later inserts from ModifyScript then land
        /// before this End Class.
        /// </summary>
        private string ClearScript(string FullScript)
        {
            int iEndHeader = SourceCodeHelper.IndexOfInsideFirstClass(FullScript);
            return FullScript.Substring(0, iEndHeader) + Environment.NewLine + "End Class" + Environment.NewLine;
        }
        /// <summary>
        /// Raises StatusMessage with this generator as the sender. It is also subscribed to the
        /// sub-generators' StatusMessage events, so their messages are relayed with this instance
        /// as the caller.
        /// </summary>
        private void ThrowMessageEvent(string Msg)
        {
            if (StatusMessage != null)
            {
                StatusMessageEventArgs e = new StatusMessageEventArgs(Msg);
                StatusMessage(this, e);
            }
        }
        #endregion
    }
}

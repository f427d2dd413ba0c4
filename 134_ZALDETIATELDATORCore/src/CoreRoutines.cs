using System;
using System.CodeDom;
using System.CodeDom.Compiler;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;

using WeltaRia;
using WeltaRia.PKLibrary;
using static WeltaRia.PKLibrary.SharedLibrary;

using DorroTo.RenderControl;
using Primes = DorroTo.RenderControl.Primes;

using ZALDETIA.TELDATORCore.Elements.Component;
using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.Property;

namespace ZALDETIA.TELDATORCore
{
    public class CoreRoutines
    {
        /// <summary>
        /// Returns the version of the TELDATOR Class Library
        /// </summary>
        /// <returns>Version</returns>
        public static Version GetCoreVersion()
        {
            Assembly aTELDATOR;
            AssemblyName nTELDATOR;

            aTELDATOR = System.Reflection.Assembly.GetExecutingAssembly();
            nTELDATOR = aTELDATOR.GetName();
            return nTELDATOR.Version;
        }

        /// <summary>
        /// Returns the version of the Application
        /// </summary>
        /// <returns>Version</returns>
        public static string GetAppVersion()
        {
            string sFileName = "FENMERO_App.ver";
            string sFullPath;
            string sExePath;

            sExePath = System.Reflection.Assembly.GetExecutingAssembly().Location;
            // Keeps only the folder holding this assembly.
            sExePath = System.IO.Path.GetDirectoryName(sExePath);
            sFullPath = sExePath + @"\" + sFileName;
            if (File.Exists(sFullPath))
            {
                string st;
                StreamReader sr = new StreamReader(sFullPath);

                // Only the first line of the version file is returned; an empty file gives null.
                st = sr.ReadLine();
                sr.Close();
                return st;
            }
            else
                return ("Info is Missing");
        }

        /// <summary>
        /// Gets the names of all standard TELDATOR types
        /// </summary>
        /// <returns>Array of names of all standard TELDATOR types</returns>
        public static string[] GetAllStandardTypeNames()
        {
            // Boolean and Object are accepted by GetTypeFromName but are not offered as standard
            // types here.
            string[] asAllStandardTypes = new string[3];

            asAllStandardTypes[0] = "String";
            asAllStandardTypes[1] = "Single";
            asAllStandardTypes[2] = "Double";
            return asAllStandardTypes;
        }

        /// <summary>
        /// Will get the system Type of a given type name
        /// </summary>
        /// <param name="TypeName">The type name</param>
        /// <returns>The System.Type value that matches the type's name given</returns>
        public static Type GetTypeFromName(string TypeName)
        {
            // Both the framework names and the C# keyword spellings are accepted; "single" is also
            // accepted in lower case. Any other name returns null.
            switch (TypeName)
            {
                case "String":
                    return typeof(System.String);
                case "Double":
                    return typeof(System.Double);
                case "Boolean":
                    return typeof(System.Boolean);
                case "Object":
                    return typeof(System.Object);
                case "string":
                    return typeof(System.String);
                case "double":
                    return typeof(System.Double);
                case "float":
                    return typeof(System.Single);
                case "single":
                    return typeof(System.Single);
                case "Single":
                    return typeof(System.Single);
                case "bool":
                    return typeof(System.Boolean);
                case "object":
                    return typeof(System.Object);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Determines whether a type can be parsed from a string
        /// </summary>
        /// <param name="TypeName">Type Name</param>
        /// <returns>Value indicating whether the type can be parsed from a string</returns>
        public static bool IsTypeParsable(string TypeName)
        {
            // Only floating-point names are treated as parsable; String, Boolean and Object are
            // converted by cast instead.
            switch (TypeName)
            {
                case "float":
                    return true;
                case "single":
                    return true;
                case "Single":
                    return true;
                case "double":
                    return true;
                case "Double":
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Makes a type cast from one type to another generating a System.CodeDom.CodeExpression object
        /// </summary>
        /// <param name="SourceValue">Source Value</param>
        /// <param name="SourceType">destination Type</param>
        /// <returns>The cast expression</returns>
        public static CodeExpression GenerateTypeCastExpression(CodeExpression SourceValue, string SourceType)
        {
            Type thisType = GetTypeFromName(SourceType);
            // Parsable types go through ToString and Parse, so a value of any runtime type with a
            // suitable string form converts; e.g. an int 3 becomes Double.Parse("3").
            if (IsTypeParsable(SourceType))
            {
                if (thisType != null)
                    return new CodeMethodInvokeExpression(new CodeTypeReferenceExpression(thisType), "Parse", new CodeMethodInvokeExpression(SourceValue, "ToString"));
                else
                    return new CodeMethodInvokeExpression(new CodeTypeReferenceExpression(SourceType), "Parse", new CodeMethodInvokeExpression(SourceValue, "ToString"));
            }
            else
            {
                if (thisType != null)
                    return new CodeCastExpression(new CodeTypeReference(thisType), SourceValue);
                else
                    return new CodeCastExpression(SourceType, SourceValue);
            }
        }

        /// <summary>
        /// Generates a CodeMemberMethod that recalculates the object and any underlying children
        /// </summary>
        /// <returns>The Recalculate Method</returns>
        public static CodeMemberMethod GenerateRecalculateMethod()
        {
            CodeMemberMethod Me = new CodeMemberMethod();
            Me.Name = "Recalculate";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(AAdvacnedDrawingParametric), "RecalculationSource"));
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(AAdvacnedDrawingParametric), "LastRecalculationSource"));
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(RecalculationDirections), "RecalculationDirection"));
            // The generated override clears this object's components before the base
            // recalculation, so they are rebuilt rather than appended; this object is passed as
            // the last recalculation source.
            Me.Statements.Add(new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"), "Clear"));
            Me.Statements.Add(new CodeMethodInvokeExpression(new CodeBaseReferenceExpression(), "Recalculate", new CodeArgumentReferenceExpression("RecalculationSource"), new CodeThisReferenceExpression(), new CodeArgumentReferenceExpression("RecalculationDirection")));

            return Me;
        }

        /// <summary>
        /// Generates a CodeMemberMethod that recalculates an object's PROPERTIES from its underlying COMPONENTS
        /// </summary>
        /// <returns>The RecalcluatePropertiesFromComponents medhod</returns>
        public static CodeMemberMethod GenerateRecalculatePropertiesFromComponentsMethod()
        {
            CodeMemberMethod Me = new CodeMemberMethod();
            Me.Name = "RecalcuatePropertiesFromComponents";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.Statements.Add(new CodeMethodInvokeExpression(new CodeBaseReferenceExpression(), "RecalcuatePropertiesFromComponents"));

            return Me;
        }

        /// <summary>
        /// Generates a CodeMemberMethod that draws an object and returns all Paradigm Plus layers.
        /// </summary>
        /// <returns>The DrawMeLayers medhod</returns>
        public static CodeMemberMethod GenerateDrawMeLayersMethod()
        {
            CodeMemberMethod Me = new CodeMemberMethod();
            Me.Name = "DrawMeLayers";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.ReturnType = new CodeTypeReference(typeof(ArrayList));
            CodeParameterDeclarationExpression thisParm = new CodeParameterDeclarationExpression(typeof(ArrayList), "oALLayers");
            //Here we mark this parameter as passed by reference
            thisParm.Direction = FieldDirection.Ref;
            Me.Parameters.Add(thisParm);

            return Me;
        }

        /// <summary>
        /// Generates a CodeMemberMethod that returns all properties names
        /// </summary>
        /// <returns>The GetAllTELDATORPropertyNames method</returns>
        public static CodeMemberMethod GenerateGetAllTELDATORPropertyNamesMethod()
        {
            CodeMemberMethod Me = new CodeMemberMethod();
            Me.Name = "GetAllTELDATORPropertyNames";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.ReturnType = new CodeTypeReference(typeof(string[]));
            return Me;
        }

        /// <summary>
        /// Generates a CodeMemberMethod that sets the value of a property via TELDATOR
        /// </summary>
        /// <param name="sourceProperties">Source Properties</param>
        /// <returns>The SetPropertyValue method</returns>
        public static CodeMemberMethod GenerateSetPropertyValueMethod(AProperty[] SourceProperties)
        {
            CodeMemberMethod Me = new CodeMemberMethod();
            Me.Name = "SetPropertyValue";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.ReturnType = new CodeTypeReference(typeof(bool));
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(string), "PropertyName"));
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(object), "PropertyValue"));
            //Adding a try catch block
            CodeTryCatchFinallyStatement thisTry = new CodeTryCatchFinallyStatement();
            foreach (AProperty thisProperty in SourceProperties)
            {
                CodeAssignStatement assignment = new CodeAssignStatement();
                assignment.Left = new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), thisProperty.ID);
                // Each property value is parsed from its string form for Single and Double types
                // and cast directly otherwise; the cast type comes from the property's ValueType.
                assignment.Right = GenerateTypeCastExpression(new CodeVariableReferenceExpression("PropertyValue"), thisProperty.ValueType);
                //Create the conditional statement
                CodeConditionStatement conditional = new CodeConditionStatement(new CodeMethodInvokeExpression(new CodeMethodReferenceExpression(new CodeVariableReferenceExpression("PropertyName"), "Equals"), new CodePrimitiveExpression(thisProperty.ID)), new CodeStatement[] { assignment, new CodeMethodReturnStatement(new CodePrimitiveExpression(true)) });
                thisTry.TryStatements.Add(conditional);
            }
            //Finish the try/catch block.
            thisTry.CatchClauses.Add(new CodeCatchClause("e", new CodeTypeReference(typeof(Exception))));
            Me.Statements.Add(thisTry);
            //add the last return value statement
            Me.Statements.Add(new CodeMethodReturnStatement(new CodePrimitiveExpression(false)));
            return Me;
         }

        /// <summary>
        /// Generates a CodeMemberMethod that returns a value in string form that matches a passed property name
        /// </summary>
        /// <param name="sourceProperties">Source Properties</param>
        /// <returns>The GetPropertyValue method</returns>
        public static CodeMemberMethod GenerateGetPropertyValueMethod(AProperty[] SourceProperties)
        {
            CodeMemberMethod Me = new CodeMemberMethod();

            Me.Name = "GetPropertyValue";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.ReturnType = new CodeTypeReference(typeof(string));
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(string), "PropertyName"));
            foreach (AProperty thisProperty in SourceProperties)
            {
                //Create the return statement
                CodeMethodReturnStatement returnStatement = new CodeMethodReturnStatement(new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), thisProperty.ID), "ToString"));
                //Create the conditional statement
                CodeConditionStatement conditional = new CodeConditionStatement(new CodeMethodInvokeExpression(new CodeMethodReferenceExpression(new CodeVariableReferenceExpression("PropertyName"), "Equals"), new CodePrimitiveExpression(thisProperty.ID)), new CodeStatement[] { returnStatement });
                Me.Statements.Add(conditional);
            }

            // A name that matches no property yields an empty string rather than null.
            Me.Statements.Add(new CodeMethodReturnStatement(new CodePrimitiveExpression("")));

            return Me;            
        }

        /// <summary>
        /// Generates a CodeMemberMethod that returns all components of an object in a generic list for the purpose of selection, hit detection and transforms
        /// </summary>
        /// <returns>The CodeMemberMethod</returns>
        public static CodeMemberMethod GenerateGetAllComponentsMethod()
        {
            CodeMemberMethod Me = new CodeMemberMethod();
            Me.Name = "GetAllComponents";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(Matrix), "SourceMatrix"));
            Me.ReturnType = new CodeTypeReference(typeof(System.Collections.Generic.List<WeltaRia.PKLibrary.IComponent>));

            return Me;
        }

        /// <summary>
        /// Generates a CodeMemberMethod that returns all anchor points of an object in a generic list as key-value pairs
        /// </summary>
        /// <returns>The CodeMemberMethod</returns>
        public static CodeMemberMethod GenerateGetAllAnchorPointsMethod()
        {
            CodeMemberMethod Me = new CodeMemberMethod();
            Me.Name = "GetAllAnchorPoints";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(Matrix), "SourceMatrix"));
            Me.ReturnType = new CodeTypeReference(typeof(System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, WeltaRia.PKLibrary.PointD>>));

            return Me;
        }

        /// <summary>
        /// Generates a CodeMemberMethod that returns all connection points of an object in a generic list as key-value pairs
        /// </summary>
        /// <returns>The CodeMemberMethod</returns>
        public static CodeMemberMethod GenerateGetAllConnectionPointsMethod()
        {
            CodeMemberMethod Me = new CodeMemberMethod();
            Me.Name = "GetAllConnectionPoints";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(Matrix), "SourceMatrix"));
            Me.ReturnType = new CodeTypeReference(typeof(System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, WeltaRia.PKLibrary.PointD>>));

            return Me;
        }

        /// <summary>
        /// Generates a CodeMemberMethod that overrides the translation of an object via the properties of the object
        /// </summary>
        /// <returns>The CodeMemberMeathod</returns>
        public static CodeMemberMethod GenerateTranslateOverrideMethod()
        {
            CodeMemberMethod Me = new CodeMemberMethod();
            Me.Name = "Translate";
            Me.Attributes = MemberAttributes.Override | MemberAttributes.Public;
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(PointD), "ReferencePoint"));
            Me.Parameters.Add(new CodeParameterDeclarationExpression(typeof(PointD), "DestinationPoint"));
            Me.Statements.Add(new CodeMethodInvokeExpression(new CodeBaseReferenceExpression(), "Translate", new CodeArgumentReferenceExpression("ReferencePoint"), new CodeArgumentReferenceExpression("DestinationPoint")));
            return Me;
        }

        /// <summary>
        /// Recursively gets the deepest, last child of a given XML Element
        /// </summary>
        /// <param name="SourceElement">Source Element</param>
        /// <returns>The deepest child element</returns>
        public static XmlElement GetDeepestChild(XmlElement SourceElement)
        {
            // Only the first child element is followed at each level; text and comment nodes
            // are skipped.
            XmlElement firstElement = (XmlElement)SourceElement.SelectSingleNode("*");
            if (firstElement != null)
                return GetDeepestChild(firstElement);
            else
                return SourceElement;
        }

        /// <summary>
        /// Generates Prime level containers from a DXF file
        /// </summary>
        /// <param name="DXFPath">Full path string to the destination DXF file</param>
        /// <returns>An array list of prime containers</returns>
        public static ArrayList GeneratePrimeContainersFromDXF(string DXFPath)
        {
            return DrawingHelpers.LoadDXFToPrimeContainer(DXFPath);
        }

        /// <summary>
        /// Generates TELDATOR components from a list of Prime container structures
        /// </summary>
        /// <param name="SourceContainers">ArrayList of prime containers</param>
        /// <returns>Array of TELDATOR components</returns>
        public static AComponent[] GenerateTELDATORComponentsFromPrimeContainers(ArrayList SourceContainers)
        {
            List<AComponent> oComps = new List<AComponent>();

            foreach (Primes.PrimeContainer thisContainer in SourceContainers)
            {
                foreach (Primes.LayerContainer thisLayer in thisContainer.oLayers)
                {
                    foreach (object thisPrime in thisLayer.oPrimes)
                    {
                        // Primes that have no component equivalent come back as null and are
                        // skipped.
                        AComponent thisComponent = AComponent.GetFromZALDETIAPrime(thisPrime);
                        if (thisComponent != null)
                            oComps.Add(thisComponent);
                    }
                }
            }

            return oComps.ToArray();
        }

        /// <summary>
        /// Determines if a property name is already used by the TELDATOR structure
        /// </summary>
        /// <param name="SourcePropertyName">Source Property Name</param>
        /// <returns>Value indicating if it is already used or not</returns>
        public static bool IsPropertyNameUsed(string SourcePropertyName)
        {
            switch (SourcePropertyName)
            {
                case "StartX":
                    return true;
                case "StartY":
                    return true;
                case "Width":
                    return true;
                case "Height":
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Determines if a property name can be overrided
        /// </summary>
        /// <param name="SourcePropertyName">Source Property Name</param>
        /// <returns>Value indicating if it is overridable or not</returns>
        public static bool IsPropertyNameOverridable(string SourcePropertyName)
        {
            switch (SourcePropertyName)
            {
                case "StartX":
                    return true;
                case "StartY":
                    return true;
                case "Width":
                    return true;
                case "Height":
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Inverts a translation/rotation/scale matrix
        /// </summary>
        /// <param name="SourceMatrix">Source Matrix</param>
        /// <returns>The inverted matrix</returns>
        public static Matrix InvertMatrix(Matrix SourceMatrix)
        {
            // The source is cloned so the caller's matrix is left unchanged; Invert throws for a
            // non-invertible matrix.
            Matrix thisMatrix = SourceMatrix.Clone();
            thisMatrix.Invert();
            return thisMatrix;
        }

        /// <summary>
        /// Converts a bindling list into an array
        /// </summary>
        /// <typeparam name="T">Type of elements in the list</typeparam>
        /// <param name="SourceList">Source List</param>
        /// <returns>The array</returns>
        public static T[] ConvertBindingListToArray<T>(BindingList<T> SourceList)
        {
            T[] Returner = new T[SourceList.Count];
            for (int loop = 0; loop < SourceList.Count; loop++)
            {
                Returner[loop] = SourceList[loop];
            }

            return Returner;
        }

        /// <summary>
        /// Generates CodeDom Compiler Parameters for TELDATOR.
        /// </summary>
        /// <param name="CompileLocation">Location and Name of file to output</param>
        /// <returns></returns>
        public static CompilerParameters GenerateCompileParameters(string CompileLocation)
        {
            CompilerParameters ReturnParameters = new CompilerParameters();

            string sAssemblyLocation = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

            // The assembly is written to disk because the CompileTELDATORModel overloads load it back
            // from OutputAssembly.
            ReturnParameters.GenerateInMemory = false;
            ReturnParameters.GenerateExecutable = false;
            ReturnParameters.WarningLevel = 1;
            ReturnParameters.OutputAssembly = CompileLocation;
            ReturnParameters.IncludeDebugInformation = true;
            ReturnParameters.ReferencedAssemblies.Add("System.dll");
            ReturnParameters.ReferencedAssemblies.Add("System.Data.dll");
            ReturnParameters.ReferencedAssemblies.Add("System.Drawing.dll");
            ReturnParameters.ReferencedAssemblies.Add("System.Xml.dll");
            ReturnParameters.ReferencedAssemblies.Add("TELDATORLibraries.PK1.dll");
            ReturnParameters.ReferencedAssemblies.Add("TELDATORLibraries.PK3.dll");
            // This path is relative, so it resolves against the current directory at compile time;
            // the Compile methods set that to the application startup folder.
            ReturnParameters.ReferencedAssemblies.Add(@".\Configurators\PP\PP1\Interface.dll");
            return ReturnParameters;
        }

        /// <summary>
        /// Given an TELDATOR model script, will compile it and return the actual TELDATOR object
        /// </summary>
        /// <param name="sVBScript">script source</param>
        /// <param name="ModelID">The Model ID String</param>
        /// <param name="SourceCompileParameters">Compile parameters</param>
        /// <param name="Results">Out Param - Compile Results</param>
        /// <returns>The actual instantiated and configured TELDATOR object</returns>
        public static AEDMLElement CompileTELDATORModel(string sVBScript, string ModelID, CompilerParameters SourceCompileParameters, out CompilerResults Results)
        {
            AEDMLElement oReturner = null;
            Results = null;
            Assembly asbTELDATORAssembly;
            Microsoft.CSharp.CSharpCodeProvider oCSCodePrvdr;

            oCSCodePrvdr = new Microsoft.CSharp.CSharpCodeProvider();
            //Send the code to the compiler
            Results = oCSCodePrvdr.CompileAssemblyFromSource(SourceCompileParameters, sVBScript);
            // The assembly is loaded only when the compiler reports no errors or warnings at all,
            // since warnings also count in Errors; otherwise null is returned and Results holds
            // the messages.
            if (Results.Errors.Count <= 0)
            {
                asbTELDATORAssembly = Assembly.LoadFile(SourceCompileParameters.OutputAssembly);
                // The generated class must live in the TELDATORClasses namespace and be named after
                // the model ID; CreateInstance returns null if no such type exists.
                oReturner = (AEDMLElement)asbTELDATORAssembly.CreateInstance("TELDATORClasses." + ModelID);
            }

            return oReturner;
        }

        /// <summary>
        /// Given an TELDATOR model, will compile it and return the actual TELDATOR object
        /// </summary>
        /// <param name="SourceModel">Source Model</param>
        /// <param name="SourceCompileParameters">Source Compile Parameters</param>
        /// <param name="ScriptGenerationParameters">Script generation parameters</param>
        /// <param name="Results">Out Param - Compile Results</param>
        /// <returns>The actual instantiated and configured TELDATOR object</returns>
        public static AEDMLElement CompileTELDATORModel(AModel SourceModel, CompilerParameters SourceCompileParameters, ScriptGenerationParameters ScriptGenerationParameters, out CompilerResults Results)
        {
            AEDMLElement oReturner = null;
            Results = null;
            if (SourceModel != null)
            {
                Assembly asbTELDATORAssembly;
                Microsoft.CSharp.CSharpCodeProvider oCSCodePrvdr;

                oCSCodePrvdr = new Microsoft.CSharp.CSharpCodeProvider();
                //Send the code to the compiler
                Results = oCSCodePrvdr.CompileAssemblyFromSource(SourceCompileParameters, SourceModel.GenerateStandaloneScript(oCSCodePrvdr, ScriptGenerationParameters));
                if (Results.Errors.Count <= 0)
                {
                    asbTELDATORAssembly = Assembly.LoadFile(SourceCompileParameters.OutputAssembly);
                    oReturner = (AEDMLElement)asbTELDATORAssembly.CreateInstance("TELDATORClasses." + SourceModel.ID);
                }
            }

            return oReturner;
        }

        /// <summary>
        /// Given an TELDATOR model, will compile it and return the actual TELDATOR object
        /// </summary>
        /// <param name="SourceScene">Source Scene</param>
        /// <param name="SourceModel">Source Model</param>
        /// <param name="SourceCompileParameters">Source Compile Parameters</param>
        /// <param name="ScriptGenerationParameters">Script generation parameters</param>
        /// <param name="Results">Out Param - Compile Results</param>
        /// <returns>The actual instantiated and configured TELDATOR object</returns>
        public static AEDMLElement CompileTELDATORModel(ZALDETIA.TELDATORCore.Elements.Scene.AScene SourceScene, AModel SourceModel, CompilerParameters SourceCompileParameters, ScriptGenerationParameters ScriptGenerationParameters, out CompilerResults Results)
        {
            AEDMLElement oReturner = null;
            Results = null;
            if (SourceModel != null)
            {
                Assembly asbTELDATORAssembly;
                Microsoft.VisualBasic.VBCodeProvider oVBCodePrvdr;

                oVBCodePrvdr = new Microsoft.VisualBasic.VBCodeProvider();
                //Send the code to the compiler
                Results = oVBCodePrvdr.CompileAssemblyFromSource(SourceCompileParameters, SourceScene.GenerateStandaloneScript(oVBCodePrvdr, ScriptGenerationParameters));
                if (Results.Errors.Count <= 0)
                {
                    asbTELDATORAssembly = Assembly.LoadFile(SourceCompileParameters.OutputAssembly);
                    oReturner = (AEDMLElement)asbTELDATORAssembly.CreateInstance("TELDATORClasses." + SourceModel.ID);
                }
            }

            return oReturner;
        }

        /// <summary>
        /// Given an TELDATOR scene, will compile it and return the actual TELDATOR object
        /// </summary>
        /// <param name="SourceScene">Source Scene</param>
        /// <param name="CodeProvider">code provider (so it is language agnostic)</param>
        /// <param name="SourceCompileParameters">Source Compile Parameters</param>
        /// <param name="ScriptGenerationParameters">Script generation parameters</param>
        /// <param name="Results">Out Param - Compile Results</param>
        /// <returns>true - if successful, false - if compile fails</returns>
        public static bool CompileScene(ZALDETIA.TELDATORCore.Elements.Scene.AScene SourceScene, CodeDomProvider CodeProvider, CompilerParameters SourceCompileParameters, ScriptGenerationParameters ScriptGenerationParameters, out CompilerResults Results)
        {
            Results = null;
            if (SourceScene != null)
            {
                // The working directory is switched to the application folder during compilation
                // so the relative reference to Interface.dll in the compile parameters resolves,
                // and restored afterwards.
                string sPrefDir = Directory.GetCurrentDirectory();
                Directory.SetCurrentDirectory(Application.StartupPath);
                Results = CodeProvider.CompileAssemblyFromSource(SourceCompileParameters, SourceScene.GenerateStandaloneScript(CodeProvider, ScriptGenerationParameters));
                Directory.SetCurrentDirectory(sPrefDir);
                //Send the code to the compiler
                if (Results.Errors.Count <= 0)
                {
                    return true;
                }
                else
                    return false;
            }
            else
                return false;
        }

        /// <summary>
        /// Given an TELDATOR model, will compile it and return the actual TELDATOR object
        /// </summary>
        /// <param name="SourceModel">Source Model</param>
        /// <param name="CodeProvider">code provider (so it is language agnostic)</param>
        /// <param name="SourceCompileParameters">Source Compile Parameters</param>
        /// <param name="ScriptGenerationParameters">Script generation parameters</param>
        /// <param name="Results">Out Param - Compile Results</param>
        /// <returns>true - if successful, false - if compile fails</returns>
        public static bool CompileModel(AModel SourceModel, CodeDomProvider CodeProvider, CompilerParameters SourceCompileParameters, ScriptGenerationParameters ScriptGenerationParameters, out CompilerResults Results)
        {
            Results = null;
            string sPrefDir = Directory.GetCurrentDirectory();
            // As in CompileScene, the relative assembly reference resolves against the startup
            // folder only while the current directory is switched; an exception in the compile
            // leaves the directory changed.
            Directory.SetCurrentDirectory(Application.StartupPath);
            Results = CodeProvider.CompileAssemblyFromSource(SourceCompileParameters, SourceModel.GenerateStandaloneScript(CodeProvider, ScriptGenerationParameters));
            Directory.SetCurrentDirectory(sPrefDir);
            //Send the code to the compiler
            if (Results.Errors.Count <= 0)
            {
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// Loads Simple TELDATOR models from a database
        /// </summary>
        /// <param name="SourceScene">Source Scene</param>
        /// <param name="SourceConnection">Source Connection</param>
        /// <returns>Whether it works or not</returns>
        public static bool LoadSceneFromDB(ZALDETIA.TELDATORCore.Elements.Scene.AScene SourceScene, IDbConnection SourceConnection)
        {
            bool sReturner = false;
            if (SourceConnection.State != ConnectionState.Open)
                SourceConnection.Open();

            if (SourceConnection.State == ConnectionState.Open)
            {
                IDbCommand dbCommand = SourceConnection.CreateCommand();
                dbCommand.CommandText = "SELECT ID, Name FROM TELDATORModels";
                IDataReader sr = dbCommand.ExecuteReader();
                // The target collection is only cleared when at least one row exists, so an empty
                // table leaves the existing models in place and returns false.
                if (sr.Read())
                {
                    SourceScene.Models.Clear();
                    do
                    {
                        SimpleModel newModel = new SimpleModel();
                        newModel.BackendID = sr.GetInt32(sr.GetOrdinal("ID"));
                        newModel.ID = sr.GetString(sr.GetOrdinal("Name"));
                        SourceScene.Models.Add(newModel);
                    }
                    while (sr.Read());

                    sReturner = true;
                }
                sr.Close();
            }

            return sReturner;
        }

        /// <summary>
        /// Loads Simple TELDATOR model overviews from a database
        /// </summary>
        /// <param name="SourceModels">Source Models</param>
        /// <param name="SourceConnection">Source Connection</param>
        /// <returns>Whether it works or not</returns>
        public static bool LoadSimpleModelOverviewsFromDB(System.Collections.Generic.ICollection<ModelOverview> SourceModels, IDbConnection SourceConnection)
        {
            bool sReturner = false;
            if (SourceConnection.State != ConnectionState.Open)
                SourceConnection.Open();

            if (SourceConnection.State == ConnectionState.Open)
            {
                IDbCommand dbCommand = SourceConnection.CreateCommand();
                dbCommand.CommandText = "SELECT ID, Name FROM TELDATORModels WHERE Type = " + ((int)ModelTypes.SimpleModel).ToString() + " ORDER BY Name";
                IDataReader sr = dbCommand.ExecuteReader();
                // An empty result leaves SourceModels untouched and returns false; it is cleared
                // only once a first row is read.
                if (sr.Read())
                {
                    SourceModels.Clear();
                    do
                    {
                        ModelOverview newModelOverview = new ModelOverview();
                        newModelOverview.ID = sr.GetInt32(sr.GetOrdinal("ID"));
                        newModelOverview.Name = sr.GetString(sr.GetOrdinal("Name"));
                        SourceModels.Add(newModelOverview);
                    }
                    while (sr.Read());

                    sReturner = true;
                }
                sr.Close();
            }

            return sReturner;
        }

        /// <summary>
        /// Loads Complex TELDATOR model overviews from a database
        /// </summary>
        /// <param name="SourceModels">Source Models</param>
        /// <param name="SourceConnection">Source Connection</param>
        /// <returns>Whether it works or not</returns>
        public static bool LoadComplexModelOverviewsFromDB(System.Collections.Generic.ICollection<ModelOverview> SourceModels, IDbConnection SourceConnection)
        {
            bool sReturner = false;
            if (SourceConnection.State != ConnectionState.Open)
                SourceConnection.Open();

            if (SourceConnection.State == ConnectionState.Open)
            {
                IDbCommand dbCommand = SourceConnection.CreateCommand();
                dbCommand.CommandText = "SELECT ID, Name FROM TELDATORModels WHERE Type = " + ((int)ModelTypes.ComplexModel).ToString() + " ORDER BY Name";
                IDataReader sr = dbCommand.ExecuteReader();
                if (sr.Read())
                {
                    SourceModels.Clear();
                    do
                    {
                        ModelOverview newModelOverview = new ModelOverview();
                        newModelOverview.ID = sr.GetInt32(sr.GetOrdinal("ID"));
                        newModelOverview.Name = sr.GetString(sr.GetOrdinal("Name"));
                        SourceModels.Add(newModelOverview);
                    }
                    while (sr.Read());

                    sReturner = true;
                }
                sr.Close();
            }

            return sReturner;
        }

        /// <summary>
        /// Loads Simple TELDATOR models from a database
        /// </summary>
        /// <param name="SourceModels">Source Models</param>
        /// <param name="SourceConnection">Source Connection</param>
        /// <returns>Whether it works or not</returns>
        public static bool LoadSimpleModelsFromDB(System.Collections.Generic.ICollection<SimpleModel> SourceModels, IDbConnection SourceConnection)
        {
            bool sReturner = false;
            if (SourceConnection.State != ConnectionState.Open)
                SourceConnection.Open();

            if (SourceConnection.State == ConnectionState.Open)
            {
                IDbCommand dbCommand = SourceConnection.CreateCommand();
                dbCommand.CommandText = "SELECT * FROM TELDATORModels WHERE Type = " + ((int)ModelTypes.SimpleModel).ToString();
                IDataReader sr = dbCommand.ExecuteReader();
                if (sr.Read())
                {
                    SourceModels.Clear();
                    do
                    {
                        SimpleModel newModel = new SimpleModel();
                        newModel.BackendID = sr.GetInt32(sr.GetOrdinal("ID"));
                        string simpleModelDefinition = sr.GetString(sr.GetOrdinal("Definition"));
                        // An empty definition still yields a model with its ID and Name; only a
                        // non-empty definition is parsed, and only the first SimpleModel element
                        // is used.
                        if (simpleModelDefinition != string.Empty)
                        {
                            XmlDocument doc = new XmlDocument();
                            doc.LoadXml(simpleModelDefinition);
                            XmlNodeList nl = doc.GetElementsByTagName("SimpleModel");
                            if (nl.Count > 0)
                                newModel.LoadFromTELDATOR((XmlElement)nl[0]);
                        }
                        newModel.ID = sr.GetString(sr.GetOrdinal("Name"));
                        SourceModels.Add(newModel);
                    }
                    while (sr.Read());

                    sReturner = true;
                }
                sr.Close();
            }

            return sReturner;
        }

        /// <summary>
        /// Loads Complex TELDATOR models from a database
        /// </summary>
        /// <param name="SourceModels">Source Models</param>
        /// <param name="SourceConnection">Source Connection</param>
        /// <param name="SimpleModels">Simple Models</param>
        /// <returns>Whether it works or not</returns>
        public static bool LoadComplexModelsFromDB(System.Collections.Generic.ICollection<ComplexModel> SourceModels, IDbConnection SourceConnection, System.Collections.Generic.IEnumerable<SimpleModel> SimpleModels)
        {
            bool sReturner = false;
            if (SourceConnection.State != ConnectionState.Open)
                SourceConnection.Open();

            if (SourceConnection.State == ConnectionState.Open)
            {
                IDbCommand dbCommand = SourceConnection.CreateCommand();
                dbCommand.CommandText = "SELECT * FROM TELDATORModels WHERE Type = " + ((int)ModelTypes.ComplexModel).ToString();
                IDataReader sr = dbCommand.ExecuteReader();
                if (sr.Read())
                {
                    SourceModels.Clear();
                    do
                    {
                        ComplexModel newModel = new ComplexModel();
                        newModel.BackendID = sr.GetInt32(sr.GetOrdinal("ID"));
                        string complexModelDefinition = sr.GetString(sr.GetOrdinal("Definition"));
                        if (complexModelDefinition != string.Empty)
                        {
                            XmlDocument doc = new XmlDocument();
                            doc.LoadXml(complexModelDefinition);
                            XmlNodeList nl = doc.GetElementsByTagName("ComplexModel");
                            if (nl.Count > 0)
                            {
                                newModel.LoadFromTELDATOR((XmlElement)nl[0]);
                                // SimpleModels may be null, in which case the children are left
                                // unresolved.
                                if (SimpleModels != null)
                                {
                                    // Child models are matched to already loaded simple models by
                                    // BackendID; a child with no match keeps whatever Model it had
                                    // after LoadFromTELDATOR.
                                    foreach (ComplexModelChildModelDetail childModelDetail in newModel.Models)
                                    {
                                        foreach (SimpleModel simpleModel in SimpleModels)
                                        {
                                            if (simpleModel.BackendID == childModelDetail.ModelBackendID)
                                            {
                                                childModelDetail.Model = simpleModel;
                                                break;
                                            }

                                        }
                                    } 

                                }
                            }
                        }
                        newModel.ID = sr.GetString(sr.GetOrdinal("Name"));
                        SourceModels.Add(newModel);
                    }
                    while (sr.Read());

                    sReturner = true;
                }
                sr.Close();
            }

            return sReturner;
        }

        /// <summary>
        /// Loads a Simple TELDATOR model from a database
        /// </summary>
        /// <param name="SourceModel">Source Model</param>
        /// <param name="SourceConnection">Source Connection</param>
        /// <param name="ID">ID of model</param>
        /// <returns>Whether it works or not</returns>
        public static bool LoadSimpleModelFromDB(SimpleModel SourceModel, IDbConnection SourceConnection, int ID)
        {
            bool sReturner = false;
            if (SourceConnection.State != ConnectionState.Open)
                SourceConnection.Open();

            if (SourceConnection.State == ConnectionState.Open)
            {
                IDbCommand dbCommand = SourceConnection.CreateCommand();
                dbCommand.CommandText = "SELECT * FROM TELDATORModels WHERE ID = " + ID.ToString();
                // SingleRow reads at most one record for this ID; if none exists the model is left
                // unchanged and false is returned.
                IDataReader sr = dbCommand.ExecuteReader(CommandBehavior.SingleRow);
                if (sr.Read())
                {
                    SourceModel.BackendID = sr.GetInt32(sr.GetOrdinal("ID"));
                    string simpleModelDefinition = sr.GetString(sr.GetOrdinal("Definition"));
                    if (simpleModelDefinition != string.Empty)
                    {
                        XmlDocument doc = new XmlDocument();
                        doc.LoadXml(simpleModelDefinition);
                        XmlNodeList nl = doc.GetElementsByTagName("SimpleModel");
                        if (nl.Count > 0)
                            SourceModel.LoadFromTELDATOR((XmlElement)nl[0]);
                    }
                    SourceModel.ID = sr.GetString(sr.GetOrdinal("Name"));
                    sReturner = true;
                }
                sr.Close();
            }

            return sReturner;
        }

        /// <summary>
        /// Loads a simple model from the database into an object instance
        /// </summary>
        /// <param name="ModelID">The model id</param>
        /// <returns>The instantiated simple model</returns>
        public static SimpleModel LoadSimpleModelFromDB(int ModelID)
        {
            // The connection is opened inside LoadSimpleModelFromDB and closed here; the success
            // flag is discarded, so a missing ID returns an empty SimpleModel.
            SqlConnection myConnection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString);
            SimpleModel myModel = new SimpleModel();
            ZALDETIA.TELDATORCore.CoreRoutines.LoadSimpleModelFromDB(myModel, myConnection, ModelID);
            myConnection.Close();

            return myModel;
        }

        /// <summary>
        /// Loads a Complex TELDATOR model from a database
        /// </summary>
        /// <param name="SourceModel">Source Model</param>
        /// <param name="SourceConnection">Source Connection</param>
        /// <param name="ID">ID of model</param>
        /// <returns>Whether it works or not</returns>
        public static bool LoadComplexModelFromDB(ComplexModel SourceModel, IDbConnection SourceConnection, int ID)
        {
            bool sReturner = false;
            if (SourceConnection.State != ConnectionState.Open)
                SourceConnection.Open();

            if (SourceConnection.State == ConnectionState.Open)
            {
                IDbCommand dbCommand = SourceConnection.CreateCommand();
                dbCommand.CommandText = "SELECT * FROM TELDATORModels WHERE ID = " + ID.ToString();
                IDataReader sr = dbCommand.ExecuteReader(CommandBehavior.SingleRow);
                if (sr.Read())
                {
                    SourceModel.BackendID = sr.GetInt32(sr.GetOrdinal("ID"));
                    string complexModelDefinition = sr.GetString(sr.GetOrdinal("Definition"));
                    if (complexModelDefinition != string.Empty)
                    {
                        XmlDocument doc = new XmlDocument();
                        doc.LoadXml(complexModelDefinition);
                        XmlNodeList nl = doc.GetElementsByTagName("ComplexModel");
                        if (nl.Count > 0)
                            SourceModel.LoadFromTELDATOR((XmlElement)nl[0]);
                    }
                    SourceModel.ID = sr.GetString(sr.GetOrdinal("Name"));
                    sReturner = true;
                } 
                // The reader must be closed before the child loads below, since they issue new
                // commands on the same connection.
                sr.Close();

                // This runs even when no row was found, in which case SourceModel.Models holds
                // whatever it had before the call.
                foreach (ComplexModelChildModelDetail childModelDetail in SourceModel.Models)
                {
                    childModelDetail.Model = new SimpleModel();
                    // Each child is loaded on the same connection that is still open here; a child
                    // that fails to load is cleared to null and makes the whole result false,
                    // while the remaining children are still tried.
                    if (!LoadSimpleModelFromDB((SimpleModel)childModelDetail.Model, SourceConnection, childModelDetail.ModelBackendID))
                    {
                        childModelDetail.Model = null;
                        sReturner = false;
                    }
                }
            }

            return sReturner;
        }

        /// <summary>
        /// Loads a complex model from the database into an object instance
        /// </summary>
        /// <param name="ModelID">The model id</param>
        /// <returns>The instantiated complex model</returns>
        public static ComplexModel LoadComplexModelFromDB(int ModelID)
        {
            // The success flag is discarded, so a missing ID or a failed child load still returns
            // a ComplexModel instance.
            SqlConnection myConnection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString);
            ComplexModel myModel = new ComplexModel();
            ZALDETIA.TELDATORCore.CoreRoutines.LoadComplexModelFromDB(myModel, myConnection, ModelID);
            myConnection.Close();

            return myModel;
        }

        /// <summary>
        /// Saves a Simple or Complex TELDATOR Model to a Database
        /// </summary>
        /// <param name="SourceModel">Source Model</param>
        /// <param name="SourceConnection">Source Connection</param>
        /// <returns>Whether it works or not</returns>
        public static bool SaveModelToDB(AModel SourceModel, IDbConnection SourceConnection)
        {
            bool sReturner = false;
            if (SourceConnection.State != ConnectionState.Open)
                SourceConnection.Open();

            if (SourceConnection.State == ConnectionState.Open)
            {
                IDbCommand dbCommand = SourceConnection.CreateCommand();
                //Create parameters
                IDbDataParameter pName = dbCommand.CreateParameter();
                pName.ParameterName = "@Name"; pName.DbType = DbType.String; pName.Size = 255;
                IDbDataParameter pType = dbCommand.CreateParameter();
                pType.ParameterName = "@Type"; pType.DbType = DbType.Int32;
                IDbDataParameter pDefinition = dbCommand.CreateParameter();
                // Size is set to int.MaxValue so the XML definition is not truncated to a fixed
                // parameter length.
                pDefinition.ParameterName = "@Definition"; pDefinition.DbType = DbType.AnsiString; pDefinition.Size = int.MaxValue;
                IDbDataParameter pID = dbCommand.CreateParameter();
                pID.ParameterName = "@ID"; pID.DbType = DbType.Int32;
                //Add parameters
                dbCommand.Parameters.Add(pName);
                dbCommand.Parameters.Add(pType);
                dbCommand.Parameters.Add(pDefinition);
                dbCommand.Parameters.Add(pID);
                //Assign Values
                pName.Value = SourceModel.ID;
                pType.Value = (int)SourceModel.Type;                            
                // The definition is generated with the model's current BackendID; for a model not
                // yet stored this value is rewritten after the insert below.
                pDefinition.Value = GetModelTELDATORDefinition(SourceModel);
                pID.Value = SourceModel.BackendID;
                //First do an attempted update
                dbCommand.CommandText = "UPDATE TELDATORModels SET Name = @Name, Type = @Type, Definition = @Definition WHERE ID = @ID";
                // An update that touches no rows means no record with this BackendID exists yet,
                // so the save falls through to an insert.
                if (dbCommand.ExecuteNonQuery() > 0)
                    sReturner = true;
                else
                {
                    //If it failed insert a new record into the database
                    pDefinition.Value = string.Empty;                    
                    // The row is inserted first without a definition because the definition embeds
                    // the model's BackendID, which only exists once the database assigns it;
                    // scope_identity returns that new ID.
                    dbCommand.CommandText = "INSERT INTO TELDATORModels (Name, Type) VALUES (@Name, @Type); SELECT CAST(scope_identity() AS int)";
                    int myID = (int)(dbCommand.ExecuteScalar());
                    //Now that we have an ID we can generat the real definition
                    SourceModel.BackendID = myID;
                    pID.Value = myID;
                    pDefinition.Value = GetModelTELDATORDefinition(SourceModel);
                    dbCommand.CommandText = "UPDATE TELDATORModels SET Definition = @Definition WHERE ID = @ID";
                    dbCommand.ExecuteNonQuery();
                    sReturner = true;
                }
            }

            return sReturner;
        }

        /// <summary>
        /// Turns an TELDATOR model into a string of it's XML representation
        /// </summary>
        /// <param name="Model">the TELDATOR model</param>
        /// <returns>string of it's XML representation</returns>
        private static string GetModelTELDATORDefinition(AModel Model)
        {
            StringWriter ws = new StringWriter();
            XmlDocument doc = new XmlDocument();
            XmlTextWriter tx = new XmlTextWriter(ws);

            tx.Formatting = Formatting.Indented;
            //Have the model generate its TELDATOR and write it to the writer
            Model.GenerateTELDATOR(doc, doc.DocumentElement).WriteTo(tx);
            ws.Close();

            return ws.ToString();
        }

        /// <summary>
        /// Removes an TELDATOR model from a database
        /// </summary>
        /// <param name="SourceConnection">Source Connection</param>
        /// <param name="TargetID">Target ID</param>
        /// <returns></returns>
        public static bool RemoveModelFromDB(IDbConnection SourceConnection, int TargetID)
        {
            bool sReturner = false;
            if (SourceConnection.State != ConnectionState.Open)
                SourceConnection.Open();

            if (SourceConnection.State == ConnectionState.Open)
            {
                IDbCommand dbCommand = SourceConnection.CreateCommand();
                // True is returned only if a row with this ID existed and was deleted.
                dbCommand.CommandText = "DELETE FROM TELDATORModels WHERE ID = " + TargetID.ToString();
                if (dbCommand.ExecuteNonQuery() > 0)
                    sReturner = true;
            }

            return sReturner;
        }

        /// <summary>
        /// Gets the maximum m_ID of a row in the database
        /// </summary>
        /// <param name="SourceConnection">Database connection</param>
        /// <param name="MaxID">Out Param - Maximum m_ID</param>
        /// <returns>Whether it opperation successful or not</returns>
        private static bool GetMaxModelID(IDbConnection SourceConnection, out int MaxID)
        {
            bool sReturner = false;
            // MaxID stays -1 when no row is read; on an empty table MAX returns NULL, which
            // GetInt32 cannot read.
            MaxID = -1;

            IDbCommand dbCommand = SourceConnection.CreateCommand();
            dbCommand.CommandText = "SELECT MAX(ID) FROM TELDATORModels";
            IDataReader sr = dbCommand.ExecuteReader(CommandBehavior.SingleRow);
            if (sr.Read())
            {
                MaxID = sr.GetInt32(0);
                sReturner = true;
            }
            sr.Close();
            return sReturner;
        }

        /// <summary>
        /// Makes a string SQL compatable (removes ' characters and replaces with ''
        /// </summary>
        /// <param name="SourceString">Source string</param>
        /// <returns>SQL Compatable string</returns>
        public static string MakeStringSQLCompatable(string SourceString)
        {
            string sReturner = SourceString;
            // Each single quote is doubled, e.g. O'Neil becomes O''Neil, so the value can sit
            // inside a quoted SQL literal.
            sReturner = sReturner.Replace("'", "''");
            return sReturner;
        }
    }
}

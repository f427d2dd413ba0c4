using System;
using System.Xml;
using System.ComponentModel;
using System.CodeDom;
using System.CodeDom.Compiler;
using System.IO;
using ZALDETIA.TELDATORCore.Elements.Model;
using WeltaRia;

namespace ZALDETIA.TELDATORCore.Elements.Scene
{
    /// <summary>
    /// Base of all scene elements. A scene owns two lists of models and stamps itself as the parent
    /// scene on every model added to either list, so the lists must be changed only through the
    /// BindingList API to keep that link.
    /// </summary>
    public abstract class AScene : AEDMLElement
    {
        public const string TELDATORRootNodeName = "Scene";

        /// <summary>
        /// Generates a new scene instance by parsing an TELDATOR XML element.
        /// </summary>
        public static AScene GetFromTELDATOR(XmlElement SourceNode)
        {
            // Stays null when the node is not named "Scene", has no "Type" attribute, or names a
            // scene type with no case below, so callers must check for null.
            AScene oElement = null;
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                XmlAttribute oSchemeType = SourceNode.GetAttributeNode("Type");

                if (oSchemeType != null)
                {
                    try
                    {
                        // Enum.Parse is case-sensitive here and throws on an unknown name; that
                        // error is wrapped below with the original kept as the inner exception.
                        SceneTypes oSceneType = (SceneTypes)Enum.Parse(typeof(SceneTypes), oSchemeType.Value);
                        switch (oSceneType)
                        {
                            case SceneTypes.GenericScene:
                                oElement = new GenericScene();
                                // The concrete scene loads from the first child node, and its
                                // LoadFromTELDATOR climbs back to this "Scene" node through ParentNode
                                // to read the shared data. The first child must be an element, or
                                // the cast fails.
                                oElement.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                        }
                    }
                    catch (System.Exception E)
                    {
                        throw new Exception("Error occured while parsing XML document", E);
                    }
                }
            }
            return oElement;
        }

        #region Members

        /// <summary>
        /// The ListChanged handlers are wired in the constructor, so these lists must not be
        /// replaced after construction or the parent-scene link is lost.
        /// </summary>
        private BindingList<SimpleModel> oModels = new BindingList<SimpleModel>();
        private BindingList<ComplexModel> oComplexModels = new BindingList<ComplexModel>();

        #endregion

        #region Constructors

        public AScene()
            : base()
        {
            // Update the parent scene for child scene objects
            oModels.ListChanged += new ListChangedEventHandler(oModels_ListChanged);
            // Only ItemAdded is handled: removing a model leaves its ParentScene pointing at this
            // scene.
            oComplexModels.ListChanged += new ListChangedEventHandler(oComplexModels_ListChanged);
        }

        #endregion

        #region Properties

        public BindingList<SimpleModel> Models
        {
            get { return this.oModels; }
        }
        public BindingList<ComplexModel> ComplexModels
        {
            get { return this.oComplexModels; }
        }

        public virtual SceneTypes Type
        {
            get { return SceneTypes.NotSpecified; }
        }

        #endregion

        #region TELDATOR Methods

        /// <summary>
        /// Kept for older callers; passes null parameters through to the overload below.
        /// </summary>
        [Obsolete]
        public virtual string GenerateStandaloneScript(CodeDomProvider SourceProvider)
        {
            return GenerateStandaloneScript(SourceProvider, null);
        }

        /// <summary>
        /// This method creates a standalone script of the scene model.
        /// Standalone means, that the script does not depend on any TELDATOR Library and only relies
        /// on the .Net Framework.
        /// </summary>
        /// <param name="SourceProvider">Source provider for building the script.</param>
        /// <param name="ScriptGenerationParameters">The parameters used to influence building the script.</param>
        /// <returns>
        /// A string containing the generated script.
        /// </returns>
        public virtual string GenerateStandaloneScript(CodeDomProvider SourceProvider, ScriptGenerationParameters ScriptGenerationParameters)
        {
            // Create the big code object
            CodeCompileUnit oCompileUnit = this.GenerateCompileUnit(ScriptGenerationParameters);
            
            // Define the temporary output stream
            TextWriter oWriter = new StringWriter();

            // Create a formatting option object which tells the output stream to use C-syntax
            CodeGeneratorOptions oOptions = new CodeGeneratorOptions();
            // "C" puts opening braces on their own line in the generated source.
            oOptions.BracingStyle = "C";           

            // Generate the code
            SourceProvider.GenerateCodeFromCompileUnit(oCompileUnit, oWriter, oOptions);

            // Return the generated code
            return oWriter.ToString();
            
        }

        /// <summary>
        /// Kept for older callers; passes null parameters through to the overload below.
        /// </summary>
        [Obsolete]
        public virtual CodeCompileUnit GenerateCompileUnit()
        {
            return GenerateCompileUnit(null);
        }

        /// <summary>
        /// Builds one namespace holding a type for every simple model and then every complex model.
        /// The declaration order in the output follows the list order.
        /// </summary>
        public virtual CodeCompileUnit GenerateCompileUnit(ScriptGenerationParameters ScriptGenerationParameters)
        {
            // This code generation is limited to creating the parts required for scenes

            // Create the main structure of the code unit
            CodeCompileUnit oCompileUnit = new CodeCompileUnit();

            // Create the main namespace object
            CodeNamespace oNamespace = new CodeNamespace("TELDATORClasses");

            // Add imports to this namespace
            oNamespace.Imports.Add(new CodeNamespaceImport("System"));
            // These imports are emitted for every scene so that model declarations can use the
            // common framework types without full names.
            oNamespace.Imports.Add(new CodeNamespaceImport("System.Collections.Generic"));
            oNamespace.Imports.Add(new CodeNamespaceImport("System.ComponentModel"));
            oNamespace.Imports.Add(new CodeNamespaceImport("System.Data"));

            // Convert all models to namespace objects
            foreach (AModel Model in Models)
            {
                // ScriptGenerationParameters may be null here, because the obsolete overloads pass
                // null.
                oNamespace.Types.Add(Model.GenerateDeclaration(ScriptGenerationParameters));
            }
            foreach (ComplexModel ComplexModel in ComplexModels)
            {
                oNamespace.Types.Add(ComplexModel.GenerateDeclaration(ScriptGenerationParameters));
            }

            // Add the namespace to the compile unit
            oCompileUnit.Namespaces.Add(oNamespace);

            // Return the compile unit
            return oCompileUnit;
        }

        #endregion

        #region Overrides

        public override TELDATORElementTypes TELDATORElementType
        {
            get { return TELDATORElementTypes.Scene; }
        }
        /// <summary>
        /// Shallow copy: the model instances are shared with the source. Because adding a model
        /// sets its ParentScene, each shared model ends up pointing at this scene instead of the
        /// source.
        /// </summary>
        public override void Copy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.Copy(SourceObject);

            // Create a strong object
            AScene oSource = (AScene)SourceObject;

            // Execute the copy
            this.Models.Clear();
            // The cast to SimpleModel in foreach throws if an item of another type is found,
            // though the list is typed so this cannot happen.
            foreach (SimpleModel Model in oSource.Models)
            {
                this.Models.Add(Model);
            }

            this.ComplexModels.Clear();
            foreach (ComplexModel Model in oSource.ComplexModels)
            {
                this.ComplexModels.Add(Model);
            }
        }
        /// <summary>
        /// Deep copy: each model is cloned, so the clones belong to this scene only and the source
        /// keeps its own models.
        /// </summary>
        public override void DeepCopy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.DeepCopy(SourceObject);

            // Create a strong object
            AScene oSource = (AScene)SourceObject;
    
            // Execute the deep copy
            this.Models.Clear();
            foreach (SimpleModel Model in oSource.Models)
            {
                this.Models.Add((SimpleModel)Model.DeepClone());
            }

            this.ComplexModels.Clear();
            foreach (ComplexModel Model in oSource.ComplexModels)
            {
                this.ComplexModels.Add((ComplexModel)Model.DeepClone());
            }
        }
        /// <summary>
        /// Reads the "Models" and "ComplexModels" sections. A section that is present replaces the
        /// current list, while a missing section leaves that list unchanged.
        /// </summary>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Call the default implementations
            if ((SourceNode.ParentNode != null) &&
                (SourceNode.ParentNode.NodeType == XmlNodeType.Element))
            {
                // Lets the base class read from the enclosing element, which follows the nested
                // layout written by GenerateTELDATOR.
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            }

            // Is it our XML data?
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                // Parse all sub-elements
                foreach (XmlElement eChildNode in SourceNode.ChildNodes)
                {
                    // Unknown child elements are ignored. The foreach cast throws if a child node
                    // is not an element, such as a comment.
                    switch (eChildNode.Name)
                    {
                        case "Models":
                            this.Models.Clear();
                            foreach (XmlElement eModelNode in eChildNode.ChildNodes)
                            {
                                // A node whose model type differs from SimpleModel makes this cast
                                // throw. Unrecognised nodes return null and are skipped.
                                SimpleModel oModel = (SimpleModel)AModel.GetFromTELDATOR(eModelNode);
                                if (oModel != null)
                                {
                                    this.Models.Add(oModel);
                                }
                            }
                            break;
                        case "ComplexModels":
                            this.ComplexModels.Clear();
                            foreach (XmlElement eModelNode in eChildNode.ChildNodes)
                            {
                                // The same rule applies as for simple models: a wrong concrete
                                // type throws, and null is skipped.
                                ComplexModel oModel = (ComplexModel)AModel.GetFromTELDATOR(eModelNode);
                                if (oModel != null)
                                {
                                    this.ComplexModels.Add(oModel);
                                }
                            }
                            break;
                    }
                }
            }
        }
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Create the XML node object
            XmlElement oReturnNode = ParentDocument.CreateElement(AScene.TELDATORRootNodeName);
            // The "Type" attribute drives GetFromTELDATOR when the scene is loaded, so it must match a
            // SceneTypes name.
            oReturnNode.SetAttribute("Type", Type.ToString());

            // Store all models
            if (this.Models.Count > 0)
            {
                // The section element is only written when the list is not empty. LastChild then
                // refers to it until the loop ends.
                oReturnNode.AppendChild(ParentDocument.CreateElement("Models"));
                foreach (AModel Model in this.Models)
                {
                    oReturnNode.LastChild.AppendChild(Model.GenerateTELDATOR(ParentDocument, oReturnNode.LastChild));
                }
            }

            // Store all complex models
            if (this.ComplexModels.Count > 0)
            {
                // This section is appended after "Models", so LastChild points at it and the
                // complex models go into the right section.
                oReturnNode.AppendChild(ParentDocument.CreateElement("ComplexModels"));
                foreach (AModel Model in this.ComplexModels)
                {
                    oReturnNode.LastChild.AppendChild(Model.GenerateTELDATOR(ParentDocument, oReturnNode.LastChild));
                }
            }           

            // Return the node
            return oReturnNode;
        }

        private void oModels_ListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemAdded)
            {
                // NewIndex is the position of the item just added, so this sets the parent on
                // exactly that model.
                oModels[e.NewIndex].ParentScene = this;
            }
        }
        private void oComplexModels_ListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemAdded)
            {
                oComplexModels[e.NewIndex].ParentScene = this;
            }
        }

        #endregion
    }
}

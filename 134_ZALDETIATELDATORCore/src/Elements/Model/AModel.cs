/*
 * Defines the abstract base for scene models. A model keeps its properties, components, anchor
 * points and connection points in observable lists. It turns changes to the property list into
 * ModelUpdated and TELDATORPropertyModified events, and keeps itself registered in its parent
 * scene's simple or complex model list. Models are read from and written to a TELDATOR XML element
 * named Model, and GetFromTELDATOR picks the subclass from that element's Type attribute.
 * GenerateDeclaration turns a model into a CodeDOM class whose constructor, recalculation,
 * drawing, component and anchor methods are built from the lists, and the script and compile
 * helpers print or compile that class.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.CodeDom;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Xml;


namespace ZALDETIA.TELDATORCore.Elements.Model
{
    #region Public Abstract Classes

    /// <summary>
    /// Subclasses report their kind through Type, and the casts in ParentScene assume that a model
    /// reporting SimpleModel is a SimpleModel and one reporting ComplexModel is a ComplexModel.
    /// </summary>
    public abstract class AModel : AEDMLElement
    {
        #region Constructors

        /// <summary>
        /// Subscribing here works because field initializers run before the constructor body, so
        /// oProperties already exists; from then on, adds and replacements in Properties reach
        /// oProperties_ListChanged.
        /// </summary>
        public AModel()
        {
            this.oProperties.ListChanged += new ListChangedEventHandler(oProperties_ListChanged);
        }

        #endregion

        #region Event Handlers

        public delegate void ModelUpdatedHandler(object sender, EventArgs e);
        /// <summary>
        /// Backing delegate for ModelUpdated; it stays null until a handler is added, which is why
        /// OnModelUpdated tests it before invoking.
        /// </summary>
        private ModelUpdatedHandler oModelUpdatedHandler;
        /// <summary>
        /// The add and remove accessors lock on the model instance, so concurrent subscriptions to
        /// the backing delegate are serialised against each other.
        /// </summary>
        public event ModelUpdatedHandler ModelUpdated
        {
            add
            {
                lock (this) { this.oModelUpdatedHandler += value; }
            }
            remove
            {
                lock (this) { this.oModelUpdatedHandler -= value; }
            }
        }

        public delegate void TELDATORPropertiesModifiedHandler(object sender, TELDATORPropertiesModifiedEventArgs e);
        /// <summary>
        /// Backing delegate for TELDATORPropertyModified, guarded by the same instance lock as the
        /// ModelUpdated one.
        /// </summary>
        private TELDATORPropertiesModifiedHandler oTELDATORPropertyModifiedHandler;
        public event TELDATORPropertiesModifiedHandler TELDATORPropertyModified
        {
            add
            {
                lock (this) { this.oTELDATORPropertyModifiedHandler += value; }
            }
            remove
            {
                lock (this) { this.oTELDATORPropertyModifiedHandler -= value; }
            }
        }

        /// <summary>
        /// Carries the kind of change and the property involved; both are fixed at construction and
        /// exposed read-only.
        /// </summary>
        public class TELDATORPropertiesModifiedEventArgs : EventArgs
        {
            #region Enums

            public enum TELDATORPropertyModificationTypes { NotSpecified, PropertyAdded, PropertyRemoved, PropertyModified }

            #endregion

            #region Private Attribute Declarations

            private TELDATORPropertyModificationTypes oModificationType;
            private Property.AProperty oNewProperty;

            #endregion

            #region Constructors

            public TELDATORPropertiesModifiedEventArgs(TELDATORPropertyModificationTypes NewModificationType, Property.AProperty NewNewProperty)
            {
                this.oModificationType = NewModificationType;
                this.oNewProperty = NewNewProperty;
            }

            #endregion

            #region Public Properities

            public TELDATORPropertyModificationTypes ModificationType
            {
                get { return this.oModificationType; }
            }

            public Property.AProperty NewProperty
            {
                get { return this.oNewProperty; }
            }

            #endregion
        }

        /// <summary>
        /// Raises ModelUpdated with a fresh, empty EventArgs and does nothing when no handler is
        /// attached; an override that does not call this base stops ModelUpdated from reaching
        /// subscribers.
        /// </summary>
        protected virtual void OnModelUpdated()
        {
            if (this.oModelUpdatedHandler != null) { this.oModelUpdatedHandler(this, new EventArgs()); }
        }

        /// <summary>
        /// Wraps the change kind and property into a new TELDATORPropertiesModifiedEventArgs and
        /// raises TELDATORPropertyModified only when a handler is attached.
        /// </summary>
        protected virtual void OnTELDATORPropertyModified(TELDATORPropertiesModifiedEventArgs.TELDATORPropertyModificationTypes ModificationType, ZALDETIA.TELDATORCore.Elements.Property.AProperty NewProperty)
        {
            if (this.oTELDATORPropertyModifiedHandler != null) { this.oTELDATORPropertyModifiedHandler(this, new TELDATORPropertiesModifiedEventArgs(ModificationType, NewProperty)); }
        }

        /// <summary>
        /// These four helpers raise the plain EventHandler events declared beside ParentScene; the
        /// setters call them only when a value actually changes, and before PropertyChanged is
        /// raised.
        /// </summary>
        protected virtual void OnParentSceneChanged()
        {
            if (this.ParentSceneChanged != null) { this.ParentSceneChanged(this, new EventArgs()); }
        }

        protected virtual void OnInheritedTypeChanged()
        {
            if (this.InheritedTypeChanged != null) { this.InheritedTypeChanged(this, new EventArgs()); }
        }

        protected virtual void OnFamilyModelChanged()
        {
            if (this.FamilyModelChanged != null) { this.FamilyModelChanged(this, new EventArgs()); }
        }

        protected virtual void OnDefaultFamilyTypeChanged()
        {
            if (this.DefaultFamilyTypeChanged != null) { this.DefaultFamilyTypeChanged(this, new EventArgs()); }
        }

        /// <summary>
        /// Additions and changes raise TELDATORPropertyModified with the affected property taken from
        /// the list at NewIndex. Deletions raise only ModelUpdated, because the removed item can no
        /// longer be read from the list.
        /// </summary>
        private void oProperties_ListChanged(object sender, ListChangedEventArgs e)
        {
            // Only ItemAdded, ItemDeleted and ItemChanged are handled. BindingList.Clear raises
            // Reset, and moves or descriptor changes fall through as well, so the clearing done in
            // Copy, DeepCopy and LoadFromTELDATOR fires no model event. The property event always
            // comes before ModelUpdated.
            switch (e.ListChangedType)
            {
                case ListChangedType.ItemAdded:
                    // Example: adding a property to a list of two gives NewIndex 2, so the new
                    // item is read back from index 2 and passed as the event's NewProperty.
                    OnTELDATORPropertyModified(TELDATORPropertiesModifiedEventArgs.TELDATORPropertyModificationTypes.PropertyAdded, this.oProperties[e.NewIndex]);
                    OnModelUpdated();
                    break;

                case ListChangedType.ItemDeleted:
                    OnModelUpdated();
                    break;

                // BindingList reports ItemChanged when an entry is replaced through the indexer,
                // and NewIndex then points at the replacing item.
                case ListChangedType.ItemChanged:
                    OnTELDATORPropertyModified(TELDATORPropertiesModifiedEventArgs.TELDATORPropertyModificationTypes.PropertyModified, this.oProperties[e.NewIndex]);
                    OnModelUpdated();
                    break;
            }
        }

        #endregion

        #region Public Constants

        /// <summary>
        /// Element name that GetFromTELDATOR expects, that LoadFromTELDATOR requires before it
        /// reads attributes and children, and that GenerateTELDATOR writes.
        /// </summary>
        public const string TELDATORRootNodeName = "Model";

        #endregion

        #region Delegates

        /// <summary>
        /// Public delegate field filled by RefreshGetRequestedVirtualValueDelegate with the
        /// combined delegates of the properties; it is null until assigned and any caller can
        /// replace it.
        /// </summary>
        public Elements.Property.AProperty.GetRequestedVirtualValueDelegate GetRequestedVirtualValue;

        #endregion

        #region Private Attribute Declarations

        /// <summary>
        /// Assigned through ParentScene, except that Copy and DeepCopy write it directly without
        /// touching any scene list.
        /// </summary>
        private Elements.Scene.AScene oParentScene = null;

        #endregion

        #region Public Static Functions

        /// <summary>
        /// Factory for a model read from XML. It returns null when the node is not named Model
        /// (case-sensitive), has no Type attribute, or names a type without a case below, such as
        /// NotSpecified. Enum.Parse matches the Type text case-sensitively against ModelTypes
        /// names, so an unknown name throws ArgumentException. That exception, like any failure
        /// inside the subclass load, is rethrown wrapped in a general Exception with the original
        /// as InnerException.
        /// </summary>
        public static AModel GetFromTELDATOR(XmlElement SourceNode)
        {
            AModel ReturnValue = null;

            if (SourceNode.Name == TELDATORRootNodeName)
            {
                XmlAttribute oTypeAttribute = SourceNode.GetAttributeNode("Type");
                if (oTypeAttribute != null)
                {

                    try
                    {
                        switch ((ModelTypes)Enum.Parse(typeof(ModelTypes), oTypeAttribute.Value))
                        {
                            case ModelTypes.SimpleModel:
                                ReturnValue = new SimpleModel();
                                // The first child, not the Model node itself, is passed in.
                                // LoadFromTELDATOR then reads the base element data from that child's
                                // parent.
                                ReturnValue.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;

                            case ModelTypes.ComplexModel:
                                ReturnValue = new ComplexModel();
                                ReturnValue.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                        }
                    }
                    catch (Exception ex)
                    {
                        throw new Exception("Error occured while parsing XML document", ex);
                    }
                }
            }

            return ReturnValue;
        }

        #endregion

        #region When ParentScene changes

        /// <summary>
        /// Plain events raised by the On...Changed helpers after the matching setter has stored its
        /// new value.
        /// </summary>
        public event EventHandler InheritedTypeChanged;
        public event EventHandler FamilyModelChanged;
        public event EventHandler DefaultFamilyTypeChanged;
        public event EventHandler ParentSceneChanged;

        /// <summary>
        /// Moving a model between scenes keeps both scenes' lists in step: the model is removed
        /// from the old scene's list for its Type, the field is switched, and then the model is
        /// added to the new scene's list. Contains checks stop duplicates when a scene already
        /// holds the model. Setting the same scene again does nothing, and setting null only
        /// detaches.
        /// </summary>
        public Elements.Scene.AScene ParentScene
        {
            get { return this.oParentScene; }
            set
            {
                if (this.oParentScene != value)
                {
                    if (this.oParentScene != null)
                    {
                        // Type picks the list; a NotSpecified model matches no case, so it changes
                        // scene without being added to or removed from either list, yet the events
                        // still fire.
                        switch (this.Type)
                        {
                            case ModelTypes.SimpleModel:
                                if (this.oParentScene.Models.Contains((SimpleModel)this)) { this.oParentScene.Models.Remove((SimpleModel)this); }
                                break;

                            case ModelTypes.ComplexModel:
                                if (this.oParentScene.ComplexModels.Contains((ComplexModel)this)) { this.oParentScene.ComplexModels.Remove((ComplexModel)this); }
                                break;
                        }
                    }

                    // The field changes between removal and insertion, so code reacting to the
                    // list changes sees the old scene during removal and the new one during
                    // insertion.
                    this.oParentScene = value;

                    if (this.oParentScene != null)
                    {
                        switch (this.Type)
                        {
                            case ModelTypes.SimpleModel:
                                if (!this.oParentScene.Models.Contains((SimpleModel)this)) { this.oParentScene.Models.Add((SimpleModel)this); }
                                break;

                            case ModelTypes.ComplexModel:
                                if (!this.oParentScene.ComplexModels.Contains((ComplexModel)this)) { this.oParentScene.ComplexModels.Add((ComplexModel)this); }
                                break;
                        }
                    }

                    // ParentSceneChanged and PropertyChanged fire only after both list updates are
                    // done.
                    OnParentSceneChanged();
                    OnPropertyChanged("ParentScene");
                }
            }
        }

        #endregion

        #region Private Attribute Declarations

        /// <summary>
        /// -1 is the starting value until it is set; Copy and DeepCopy carry over the source's
        /// value.
        /// </summary>
        private int iBackendID = -1;
        private string sID = string.Empty;
        /// <summary>
        /// Observable lists whose contents drive both the XML form and the generated class; of
        /// these, this class watches only Properties for change events.
        /// </summary>
        private BindingList<Elements.Property.AProperty> oProperties = new BindingList<Elements.Property.AProperty>();
        private BindingList<Elements.Component.AComponent> oComponents = new BindingList<Elements.Component.AComponent>();
        private BindingList<Elements.ConnectionPoint.AnchorConnectionPoint> oAnchorPoints = new BindingList<ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AnchorConnectionPoint>();
        private BindingList<Elements.ConnectionPoint.AConnectionPoint> oConnectionPoints = new BindingList<Elements.ConnectionPoint.AConnectionPoint>();
        /// <summary>
        /// An empty InheritedType means GenerateDeclaration derives the generated class from
        /// AEDMLElement.
        /// </summary>
        private string sInheritedType = "";
        private string sDefaultFamilyType = "";
        private bool bFamilyModel = false;
        /// <summary>
        /// Both shape flags start true, and GenerateDeclaration emits an explicit assignment for
        /// each, whether it is true or false.
        /// </summary>
        private bool bSetAutoCalculateShape = true;
        private bool bSetCloseShape = true;

        #endregion

        #region Public Properties

        /// <summary>
        /// BackendID is written out by GenerateTELDATOR but is not among the attributes LoadFromTELDATOR
        /// reads, so it keeps its default of -1 after a load.
        /// </summary>
        public int BackendID
        {
            get { return this.iBackendID; }
            set
            {
                if (this.iBackendID != value)
                {
                    this.iBackendID = value;
                    OnPropertyChanged("BackendID");
                }
            }
        }

        /// <summary>
        /// Unlike the other setters, ID raises PropertyChanged on every assignment, even when the
        /// value is unchanged. The ID is also the generated class name and the key that
        /// GetInheritedModel matches against InheritedType.
        /// </summary>
        public string ID
        {
            get { return sID; }
            set
            {
                sID = value;
                OnPropertyChanged("ID");
            }
        }

        public BindingList<Elements.Property.AProperty> Properties { get { return this.oProperties; } }
        public BindingList<Elements.Component.AComponent> Components { get { return this.oComponents; } }
        public BindingList<Elements.ConnectionPoint.AnchorConnectionPoint> AnchorPoints { get { return this.oAnchorPoints; } }
        public BindingList<Elements.ConnectionPoint.AConnectionPoint> ConnectionPoints { get { return this.oConnectionPoints; } }
        /// <summary>
        /// Holds either the ID of another model in the same scene or the name of a type;
        /// GenerateDeclaration first tries it as a type name and otherwise uses it as a base class
        /// name.
        /// </summary>
        public string InheritedType
        {
            get { return this.sInheritedType; }
            set
            {
                if (this.sInheritedType != value)
                {
                    this.sInheritedType = value;
                    OnInheritedTypeChanged();
                    OnPropertyChanged("InheritedType");
                }
            }
        }

        /// <summary>
        /// When true, GenerateDeclaration sets the generated declaration's Attributes to Abstract.
        /// </summary>
        public bool FamilyModel
        {
            get { return this.bFamilyModel; }
            set
            {
                if (this.bFamilyModel != value)
                {
                    this.bFamilyModel = value;
                    OnFamilyModelChanged();
                    OnPropertyChanged("FamilyModel");
                }
            }
        }

        /// <summary>
        /// Written into the generated constructor as an AutoCalculateShape assignment.
        /// </summary>
        public bool SetAutoCalculateShape
        {
            get { return this.bSetAutoCalculateShape; }
            set
            {
                if (this.bSetAutoCalculateShape != value)
                {
                    this.bSetAutoCalculateShape = value;
                    OnPropertyChanged("SetAutoCalculateShape");
                }
            }
        }

        /// <summary>
        /// Written into the generated constructor as a CloseShape assignment.
        /// </summary>
        public bool SetCloseShape
        {
            get { return this.bSetCloseShape; }
            set
            {
                if (this.bSetCloseShape != value)
                {
                    this.bSetCloseShape = value;
                    OnPropertyChanged("SetCloseShape");
                }
            }
        }

        public string DefaultFamilyType
        {
            get { return this.sDefaultFamilyType; }
            set
            {
                if (this.sDefaultFamilyType != value)
                {
                    this.sDefaultFamilyType = value;
                    OnDefaultFamilyTypeChanged();
                    OnPropertyChanged("DefaultFamilyType");
                }
            }
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Kept for older callers; it forwards with null script generation parameters.
        /// </summary>
        [Obsolete]
        public bool CompileDeclaration(CodeDomProvider SourceProvider, CompilerParameters SourceParameters)
        {
            return this.CompileDeclaration(SourceProvider, SourceParameters, null);
        }

        /// <summary>
        /// Generates the class, prints it as C-braced source and compiles that single source with
        /// the caller's parameters. Only the type itself is printed, without a namespace or using
        /// directives, so names inside it must resolve as written. It returns false when no
        /// declaration is produced or the compiler reports errors; warnings alone still give true.
        /// The compiled assembly is not returned.
        /// </summary>
        public bool CompileDeclaration(CodeDomProvider SourceProvider, CompilerParameters SourceParameters, WeltaRia.ScriptGenerationParameters ScriptGenerationParameters)
        {
            CodeTypeDeclaration Declaration = this.GenerateDeclaration(ScriptGenerationParameters);

            if (Declaration != null)
            {
                StringWriter oWriter = new StringWriter();

                CodeGeneratorOptions oGeneratorOptions = new CodeGeneratorOptions();
                // C bracing puts each opening brace on its own line.
                oGeneratorOptions.BracingStyle = "C";

                SourceProvider.GenerateCodeFromType(Declaration, oWriter, oGeneratorOptions);


                // CompileAssemblyFromSource takes an array of sources; here it holds exactly one
                // text, the printed class.
                CompilerResults oCompilerResults = SourceProvider.CompileAssemblyFromSource(SourceParameters, new string[] { oWriter.ToString() });

                if (oCompilerResults.Errors.HasErrors) { return false; }
                return true;
            }
            else
            {
                return false;
            }

        }

        /// <summary>
        /// Kept for older callers; it forwards with null script generation parameters.
        /// </summary>
        [Obsolete]
        public virtual string GenerateStandaloneScript(CodeDomProvider SourceProvider)
        {
            return this.GenerateStandaloneScript(SourceProvider, null);
        }

        /// <summary>
        /// Unlike CompileDeclaration, which prints the bare type, this wraps the class in a compile
        /// unit with a namespace and four imports, so the text stands on its own, and it returns
        /// that text instead of compiling it.
        /// </summary>
        public virtual string GenerateStandaloneScript(CodeDomProvider SourceProvider, WeltaRia.ScriptGenerationParameters ScriptGenerationParameters)
        {
            CodeCompileUnit CompiledUnit = new CodeCompileUnit();

            CodeNamespace Space = new CodeNamespace("WeltaRia.PKLibrary");

            Space.Imports.Add(new CodeNamespaceImport("System"));
            Space.Imports.Add(new CodeNamespaceImport("System.Collections.Generic"));
            Space.Imports.Add(new CodeNamespaceImport("System.ComponentModel"));
            Space.Imports.Add(new CodeNamespaceImport("System.Data"));


            Space.Types.Add(this.GenerateDeclaration(ScriptGenerationParameters));

            CompiledUnit.Namespaces.Add(Space);

            TextWriter SWriter = new StringWriter();
            CodeGeneratorOptions GeneratorOptions = new CodeGeneratorOptions();
            GeneratorOptions.BracingStyle = "C";

            SourceProvider.GenerateCodeFromCompileUnit(CompiledUnit, SWriter, GeneratorOptions);

            return SWriter.ToString();
        }

        #endregion

        #region Public Virtual Functions

        /// <summary>
        /// Subclasses override this value. The value decides which scene list the model joins and
        /// the Type attribute written to TELDATOR.
        /// </summary>
        public virtual ModelTypes Type
        {
            get { return ModelTypes.NotSpecified; }
        }

        /// <summary>
        /// Linear search by ID in list order; if IDs repeat, the first match wins, and null means
        /// no property has that ID. Only this model's own properties are searched, not those of an
        /// inherited model.
        /// </summary>
        public virtual Elements.Property.AProperty GetProperty(string SourceID)
        {
            foreach (Elements.Property.AProperty evalProperty in this.oProperties)
            {
                if (evalProperty.ID == SourceID) { return evalProperty; }
            }

            return null;
        }

        /// <summary>
        /// This model's own connection points come first, followed by those of the inherited model,
        /// which in turn appends its own inherited model's points, so the result walks the
        /// InheritedType chain upward. Example: if A inherits B and B inherits nothing, A's points
        /// come first, then B's. Each step resolves through that model's own ParentScene, so a
        /// model without a scene ends the chain.
        /// </summary>
        public Elements.ConnectionPoint.AConnectionPoint[] GetAllConnectionPoints()
        {
            List<Elements.ConnectionPoint.AConnectionPoint> oReturnValue = new List<ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint>();
            oReturnValue.AddRange(this.ConnectionPoints);

            AModel oInheritedModel = this.GetInheritedModel();
            if (oInheritedModel != null) { oReturnValue.AddRange(oInheritedModel.GetAllConnectionPoints()); }

            return oReturnValue.ToArray();
        }

        #endregion

        #region Private Functions

        /// <summary>
        /// Collects each property's GetRequestedVirtualValue delegate and combines them into one
        /// multicast delegate that invokes them in list order. Delegate.Combine skips null entries
        /// and returns null for an empty array, so a model without properties ends up with a null
        /// field.
        /// </summary>
        private void RefreshGetRequestedVirtualValueDelegate()
        {
            List<Elements.Property.AProperty.GetRequestedVirtualValueDelegate> FuncPointers = new List<Elements.Property.AProperty.GetRequestedVirtualValueDelegate>();

            foreach (Elements.Property.AProperty evalProperty in this.Properties)
            {
                FuncPointers.Add(evalProperty.GetRequestedVirtualValue);
            }

            this.GetRequestedVirtualValue = (Elements.Property.AProperty.GetRequestedVirtualValueDelegate)System.Delegate.Combine(FuncPointers.ToArray());
        }

        /// <summary>
        /// Resolves InheritedType to a model by matching IDs in the parent scene's Models list
        /// only; complex models, which are kept in ComplexModels, are not searched. The first match
        /// wins, and no scene or no match gives null.
        /// </summary>
        private AModel GetInheritedModel()
        {
            if (this.ParentScene != null)
            {
                foreach (AModel evalModel in this.ParentScene.Models)
                {
                    if (evalModel.ID == this.InheritedType) { return evalModel; }
                }
            }

            return null;
        }

        #endregion

        #region Overridden Functions

        public override TELDATORElementTypes TELDATORElementType
        {
            get { return TELDATORElementTypes.Model; }
        }

        /// <summary>
        /// Shallow copy: after the base copy, each list is emptied and refilled with the source's
        /// own item objects, so both models then share the same properties, components and points.
        /// Scalar fields and the parent scene are written straight to the fields, so no setter
        /// events fire, no scene list changes, and the copy is not added to the source's scene.
        /// Refilling Properties raises TELDATORPropertyModified and ModelUpdated once per added
        /// property, while the Clear raises neither.
        /// </summary>
        public override void Copy(object SourceObject)
        {
            base.Copy(SourceObject);

            // Throws InvalidCastException when the source is not an AModel.
            AModel SourceModel = (AModel)SourceObject;

            this.Properties.Clear();
            foreach (Elements.Property.AProperty evalProperty in SourceModel.Properties)
            {
                this.Properties.Add(evalProperty);
            }

            this.Components.Clear();
            foreach (Elements.Component.AComponent evalComponent in SourceModel.Components)
            {
                this.Components.Add(evalComponent);
            }

            this.AnchorPoints.Clear();
            foreach (Elements.ConnectionPoint.AnchorConnectionPoint evalPoint in SourceModel.AnchorPoints)
            {
                this.AnchorPoints.Add(evalPoint);
            }

            this.ConnectionPoints.Clear();
            foreach (Elements.ConnectionPoint.AConnectionPoint evalPoint in SourceModel.ConnectionPoints)
            {
                this.ConnectionPoints.Add(evalPoint);
            }

            this.iBackendID = SourceModel.iBackendID;
            this.sID = SourceModel.sID;
            this.sInheritedType = SourceModel.sInheritedType;
            this.bFamilyModel = SourceModel.bFamilyModel;
            this.sDefaultFamilyType = SourceModel.sDefaultFamilyType;

            this.oParentScene = SourceModel.oParentScene;
        }

        /// <summary>
        /// Works like Copy, except that every list item is replaced by its DeepClone, so edits to
        /// the copy's items do not reach the source. The parent scene reference is still shared as
        /// a plain field, without list registration.
        /// </summary>
        public override void DeepCopy(object SourceObject)
        {
            base.DeepCopy(SourceObject);

            AModel SourceModel = (AModel)SourceObject;

            this.Properties.Clear();
            foreach (Elements.Property.AProperty evalProperty in SourceModel.Properties)
            {
                this.Properties.Add((Elements.Property.AProperty)evalProperty.DeepClone());
            }

            this.Components.Clear();
            foreach (Elements.Component.AComponent evalComponent in SourceModel.Components)
            {
                this.Components.Add((Elements.Component.AComponent)evalComponent.DeepClone());
            }

            this.AnchorPoints.Clear();
            foreach (Elements.ConnectionPoint.AnchorConnectionPoint evalPoint in SourceModel.AnchorPoints)
            {
                this.AnchorPoints.Add((Elements.ConnectionPoint.AnchorConnectionPoint)evalPoint.DeepClone());
            }

            this.ConnectionPoints.Clear();
            foreach (Elements.ConnectionPoint.AConnectionPoint evalPoint in SourceModel.ConnectionPoints)
            {
                this.ConnectionPoints.Add((Elements.ConnectionPoint.AConnectionPoint)evalPoint.DeepClone());
            }

            this.iBackendID = SourceModel.iBackendID;
            this.sID = SourceModel.sID;
            this.sInheritedType = SourceModel.sInheritedType;
            this.bFamilyModel = SourceModel.bFamilyModel;
            this.sDefaultFamilyType = SourceModel.sDefaultFamilyType;

            this.oParentScene = SourceModel.oParentScene;
        }

        /// <summary>
        /// Loading runs in two stages. The parent element, when there is one, goes to the base
        /// loader; then, only if this node itself is named Model, its attributes and section
        /// children are read. Values are set through the properties, so change events fire during a
        /// load. Attributes without a case, such as Type, are ignored, and a missing attribute
        /// leaves the current value.
        /// </summary>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            if (SourceNode.ParentNode != null)
            {
                if (SourceNode.ParentNode.NodeType == XmlNodeType.Element) { base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode); }
            }

            if (SourceNode.Name == TELDATORRootNodeName)
            {
                foreach (XmlAttribute evalAttribute in SourceNode.Attributes)
                {
                    switch (evalAttribute.Name)
                    {
                        case "ID": ID = evalAttribute.Value; break;
                        case "InheritedType": InheritedType = evalAttribute.Value; break;
                        // bool.Parse accepts only true or false, ignoring case. Any other text
                        // throws, which GetFromTELDATOR wraps.
                        case "FamilyModel": FamilyModel = bool.Parse(evalAttribute.Value); break;
                        case "DefaultFamilyType": DefaultFamilyType = evalAttribute.Value; break;
                        case "SetAutoCalculateShape": SetAutoCalculateShape = bool.Parse(evalAttribute.Value); break;
                        case "SetCloseShape": SetCloseShape = bool.Parse(evalAttribute.Value); break;
                    }
                }

                // foreach over XmlElement casts every child node, so the Model node must contain
                // only element children. A missing section leaves its list as it was, while a
                // present section replaces the list even if it turns out empty.
                foreach (XmlElement evalElement in SourceNode.ChildNodes)
                {
                    switch (evalElement.Name)
                    {
                        case "Properties":
                            // Clearing raises only Reset, so the model events here come from the
                            // Adds that follow, one pair per loaded property; items for which the
                            // factory returns null are skipped.
                            this.Properties.Clear();
                            foreach (XmlElement evalPropertyElement in evalElement.ChildNodes)
                            {
                                Property.AProperty eval = Property.AProperty.GetFromTELDATOR(evalPropertyElement);
                                if (eval != null)
                                {
                                    this.Properties.Add(eval);
                                }
                            }
                            break;

                        case "Components":
                            this.Components.Clear();
                            foreach (XmlElement evalComponentElement in evalElement.ChildNodes)
                            {
                                Component.AComponent eval = Component.AComponent.GetFromTELDATOR(evalComponentElement);
                                if (eval != null)
                                {
                                    this.Components.Add(eval);
                                }
                            }
                            break;

                        case "AnchorPoints":
                            this.AnchorPoints.Clear();
                            foreach (XmlElement evalPointElement in evalElement.ChildNodes)
                            {
                                // Each child must yield an AnchorConnectionPoint; unlike the other
                                // sections, results are not filtered, and the cast throws for any
                                // other point type.
                                ConnectionPoint.AnchorConnectionPoint eval = (ConnectionPoint.AnchorConnectionPoint)ConnectionPoint.AConnectionPoint.GetFromTELDATOR(evalPointElement);
                                this.AnchorPoints.Add(eval);
                            }
                            break;

                        case "ConnectionPoints":
                            this.ConnectionPoints.Clear();
                            foreach (XmlElement evalPointElement in evalElement.ChildNodes)
                            {
                                ConnectionPoint.AConnectionPoint eval = ConnectionPoint.AConnectionPoint.GetFromTELDATOR(evalPointElement);
                                if (eval != null)
                                {
                                    this.ConnectionPoints.Add(eval);
                                }
                            }
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// The Type attribute written here is what GetFromTELDATOR switches on. Empty collections are
        /// left out, and LoadFromTELDATOR then keeps the existing items for those sections.
        /// </summary>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Numbers and flags are written as text; bool.ToString gives True or False, which
            // bool.Parse reads back. Section elements are appended in a fixed order: Properties,
            // Components, AnchorPoints, ConnectionPoints.
            XmlElement ReturnValue = ParentDocument.CreateElement(TELDATORRootNodeName);

            ReturnValue.SetAttribute("BackendID", this.BackendID.ToString());
            ReturnValue.SetAttribute("ID", this.ID);
            ReturnValue.SetAttribute("Type", this.Type.ToString());
            ReturnValue.SetAttribute("InheritedType", this.InheritedType);
            ReturnValue.SetAttribute("FamilyModel", this.FamilyModel.ToString());
            ReturnValue.SetAttribute("DefaultFamilyType", this.DefaultFamilyType);
            ReturnValue.SetAttribute("SetAutoCalculateShape", this.SetAutoCalculateShape.ToString());
            ReturnValue.SetAttribute("SetCloseShape", this.SetCloseShape.ToString());

            // LastChild is the section element just appended, so each item's XML is nested inside
            // it, and each item also receives that section as its parent node.
            if (this.Properties.Count > 0)
            {
                ReturnValue.AppendChild(ParentDocument.CreateElement("Properties"));
                foreach (Elements.Property.AProperty evalProperty in this.Properties)
                {
                    ReturnValue.LastChild.AppendChild(evalProperty.GenerateTELDATOR(ParentDocument, ReturnValue.LastChild));
                }
            }

            if (this.Components.Count > 0)
            {
                ReturnValue.AppendChild(ParentDocument.CreateElement("Components"));
                foreach (Elements.Component.AComponent evalComponent in this.Components)
                {
                    ReturnValue.LastChild.AppendChild(evalComponent.GenerateTELDATOR(ParentDocument, ReturnValue.LastChild));
                }
            }

            if (this.AnchorPoints.Count > 0)
            {
                ReturnValue.AppendChild(ParentDocument.CreateElement("AnchorPoints"));
                foreach (Elements.ConnectionPoint.AnchorConnectionPoint evalPoint in this.AnchorPoints)
                {
                    ReturnValue.LastChild.AppendChild(evalPoint.GenerateTELDATOR(ParentDocument, ReturnValue.LastChild));
                }
            }

            if (this.ConnectionPoints.Count > 0)
            {
                ReturnValue.AppendChild(ParentDocument.CreateElement("ConnectionPoints"));
                foreach (Elements.ConnectionPoint.AConnectionPoint evalPoint in this.ConnectionPoints)
                {
                    ReturnValue.LastChild.AppendChild(evalPoint.GenerateTELDATOR(ParentDocument, ReturnValue.LastChild));
                }
            }

            return ReturnValue;
        }

        [Obsolete]
        public virtual CodeTypeDeclaration GenerateDeclaration()
        {
            return this.GenerateDeclaration(null);
        }

        /// <summary>
        /// Builds a class named after ID. Its members, in order, are a constructor, the property
        /// and anchor members, and methods from CoreRoutines templates: recalculation, layer
        /// drawing, property name listing, property get and set, component collection, anchor and
        /// connection point listing, and a translate override. Template methods that come back null
        /// are left out, except the recalculation and drawing templates, which are used without a
        /// check. The generated bodies reach each anchor point's object through a member named
        /// after the anchor's ID.
        /// </summary>
        public virtual CodeTypeDeclaration GenerateDeclaration(WeltaRia.ScriptGenerationParameters ScriptGenerationParameters)
        {
            CodeTypeDeclaration ReturnValue = new CodeTypeDeclaration();

            ReturnValue.IsClass = true;
            ReturnValue.Name = this.ID;
            
            if (this.FamilyModel) { ReturnValue.Attributes = MemberAttributes.Abstract; }

            // A name that CoreRoutines.GetTypeFromName resolves is referenced as a Type. Otherwise
            // the raw name is used, which lets another model's generated class, named after its
            // ID, serve as the base.
            if (this.InheritedType.Length > 0)
            {

                Type oInheritedType = CoreRoutines.GetTypeFromName(this.InheritedType);
                if (oInheritedType != null)
                {
                    ReturnValue.BaseTypes.Add(oInheritedType);
                }
                else
                {
                    ReturnValue.BaseTypes.Add(this.InheritedType);
                }
            }
            else
            {
                ReturnValue.BaseTypes.Add(typeof(WeltaRia.PKLibrary.AEDMLElement));
            }

            // The public constructor sets defaults, registers connection points and fixes the
            // shape flags, in that order.
            CodeConstructor oConstructor = new CodeConstructor();
            oConstructor.Attributes = MemberAttributes.Public;
            foreach (Elements.Property.AProperty evalProperty in this.Properties)
            {
                // Only standard properties with a default value get an initializer; the value goes
                // to a field named after the property ID, surrounded by whatever setup and cleanup
                // statements the property supplies.
                if (evalProperty.Type == Elements.Property.PropertyTypes.StandardProperty)
                {
                    Elements.Property.StandardProperty oStandardProperty = evalProperty as Elements.Property.StandardProperty;
                    if (oStandardProperty.DefaultValue != null)
                    {
                        oConstructor.Statements.AddRange(oStandardProperty.GenerateFieldMemeberPreStatements());
                        oConstructor.Statements.Add(new CodeAssignStatement(new CodeFieldReferenceExpression(new CodeThisReferenceExpression(), oStandardProperty.ID), oStandardProperty.DefaultValue.GenerateExpression()));
                        oConstructor.Statements.AddRange(oStandardProperty.GenerateFieldMemeberPostStatements());
                    }
                }
            }

            // Each connection point is added under its ID to both ConnectionPoints and
            // BaseConnectionPoints. The point creation expression is emitted twice, so the
            // generated code evaluates it separately for each collection.
            foreach (Elements.ConnectionPoint.AConnectionPoint evalPoint in this.ConnectionPoints)
            {
                oConstructor.Statements.AddRange(evalPoint.Point.GeneratePreStatements());
                oConstructor.Statements.Add(new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "ConnectionPoints"), "Add", new CodePrimitiveExpression(evalPoint.ID), evalPoint.Point.GeneratePointCreationExpression()));
                oConstructor.Statements.Add(new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "BaseConnectionPoints"), "Add", new CodePrimitiveExpression(evalPoint.ID), evalPoint.Point.GeneratePointCreationExpression()));
                oConstructor.Statements.AddRange(evalPoint.Point.GeneratePostStatements());
            }

            if (this.SetAutoCalculateShape)
            {
                oConstructor.Statements.Add(new CodeAssignStatement(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "AutoCalculateShape"), new CodePrimitiveExpression(true)));
            }
            else
            {
                oConstructor.Statements.Add(new CodeAssignStatement(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "AutoCalculateShape"), new CodePrimitiveExpression(false)));
            }

            if (this.SetCloseShape)
            {
                oConstructor.Statements.Add(new CodeAssignStatement(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "CloseShape"), new CodePrimitiveExpression(true)));
            }
            else
            {
                oConstructor.Statements.Add(new CodeAssignStatement(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "CloseShape"), new CodePrimitiveExpression(false)));
            }

            

            ReturnValue.Members.Add(oConstructor);

            // Properties and anchor points each contribute a property member and a field member;
            // either one is skipped when its generator returns null.
            foreach (Elements.Property.AProperty evalProperty in this.Properties)
            {
                CodeMemberProperty oProperty = evalProperty.GeneratePropertyMember();
                CodeMemberField oField = evalProperty.GenerateFieldMemeber();
                if (oProperty != null) { ReturnValue.Members.Add(oProperty); }
                if (oField != null) { ReturnValue.Members.Add(oField); }
            }

            foreach (Elements.ConnectionPoint.AnchorConnectionPoint evalPoint in this.AnchorPoints)
            {
                CodeMemberProperty oProperty = evalPoint.GeneratePropertyMember();
                CodeMemberField oField = evalPoint.GenerateFieldMemeber();
                if (oProperty != null) { ReturnValue.Members.Add(oProperty); }
                if (oField != null) { ReturnValue.Members.Add(oField); }
            }

            // Component statements are emitted in three passes: all setup statements first, then
            // one Add per component, then all cleanup statements. In the generated method, every
            // component's setup therefore runs before any component is built.
            CodeMemberMethod oRecalculateMethod = CoreRoutines.GenerateRecalculateMethod();
            foreach (Elements.Component.AComponent evalComponent in this.Components)
            {
                foreach (CodeStatement evalStatement in evalComponent.GeneratePreStatements()) { oRecalculateMethod.Statements.Add(evalStatement); }
            }

            foreach (Elements.Component.AComponent evalComponent in this.Components)
            {
                CodeExpressionCollection ComponentExpressions = evalComponent.GenerateExpression();
                // Only a component that yields exactly one expression gets an Add call, with that
                // expression as its sole argument; zero or several expressions produce no Add.
                if (ComponentExpressions.Count == 1)
                {
                    CodeMethodInvokeExpression oMethod = new CodeMethodInvokeExpression();
                    oMethod.Method = new CodeMethodReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"), "Add");
                    oMethod.Parameters.AddRange(ComponentExpressions);
                    oRecalculateMethod.Statements.Add(oMethod);
                }
                // The property reference named "Count - 1" prints literally, giving
                // this.Components[this.Components.Count - 1].ID = "id", which tags the last item
                // in Components with this component's ID. Example: after the second Add, Count is
                // 2 and index 1 receives the ID.
                oRecalculateMethod.Statements.Add(new CodeAssignStatement(new CodePropertyReferenceExpression(new CodeArrayIndexerExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"), new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"), "Count - 1")), "ID"), new CodePrimitiveExpression(evalComponent.ID.ToString())));
            }
            foreach (Elements.Component.AComponent evalComponent in this.Components)
            {
                foreach (CodeStatement evalStatement in evalComponent.GeneratePostStatements()) { oRecalculateMethod.Statements.Add(evalStatement); }
            }


            // During recalculation, connection points are reassigned by ID through the indexers
            // rather than added again as in the constructor.
            foreach (Elements.ConnectionPoint.AConnectionPoint evalPoint in this.ConnectionPoints)
            {
                oRecalculateMethod.Statements.AddRange(evalPoint.Point.GeneratePreStatements());
                oRecalculateMethod.Statements.Add(new CodeAssignStatement(new CodeArrayIndexerExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "ConnectionPoints"), new CodePrimitiveExpression(evalPoint.ID)), evalPoint.Point.GeneratePointCreationExpression()));
                oRecalculateMethod.Statements.Add(new CodeAssignStatement(new CodeArrayIndexerExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "BaseConnectionPoints"), new CodePrimitiveExpression(evalPoint.ID)), evalPoint.Point.GeneratePointCreationExpression()));
                oRecalculateMethod.Statements.AddRange(evalPoint.Point.GeneratePostStatements());
            }

            // For each anchor whose object is set, the generated code first recalculates that
            // object, then shifts it so that its connection point named ConnectionPointID sits on
            // the anchor's own point. The offset is start minus end: an anchor at (10, 5) and an
            // object point at (2, 1) give a translation of (8, 4), which maps (2, 1) onto (10, 5).
            foreach (Elements.ConnectionPoint.AnchorConnectionPoint oAnchorPoint in this.AnchorPoints)
            {
                oRecalculateMethod.Statements.Add(new CodeConditionStatement(new CodeBinaryOperatorExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), CodeBinaryOperatorType.IdentityInequality, new CodePrimitiveExpression(null)), new CodeExpressionStatement(new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), "Recalculate"))));

                // Each anchor gets its own if block, so fSX, fEX, fSY, fEY and the enumerators can
                // reuse their names across anchors without clashing in the generated C#.
                CodeConditionStatement AnchorStatement = new CodeConditionStatement(new CodeBinaryOperatorExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), CodeBinaryOperatorType.IdentityInequality, new CodePrimitiveExpression(null)));

                AnchorStatement.TrueStatements.AddRange(oAnchorPoint.Point.GeneratePreStatements());
                AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(float), "fSX", oAnchorPoint.Point.X.GenerateExpression()));
                AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(float), "fEX", new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), oAnchorPoint.ConnectionPointID), "X")));
                AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(float), "fSY", oAnchorPoint.Point.Y.GenerateExpression()));
                AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(float), "fEY", new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), oAnchorPoint.ConnectionPointID), "Y")));
                AnchorStatement.TrueStatements.AddRange(oAnchorPoint.Point.GeneratePostStatements());

                // new Matrix() starts as the identity, so after Translate it holds only the anchor
                // offset.
                AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(Matrix), "oConversionMatrix", new CodeObjectCreateExpression(typeof(Matrix))));
                AnchorStatement.TrueStatements.Add(new CodeMethodInvokeExpression(new CodeArgumentReferenceExpression("oConversionMatrix"), "Translate", new CodeSnippetExpression("fSX - fEX"), new CodeSnippetExpression("fSY - fEY")));

                AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(IEnumerator<WeltaRia.PKLibrary.IComponent>), "oComponentEnumerator", new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), "Components"), "GetEnumerator")));

                // Empty init and increment statements print as a for loop with only the MoveNext
                // condition, which walks the enumerator by hand.
                CodeIterationStatement oForStatement = new CodeIterationStatement(new CodeSnippetStatement(), new CodeMethodInvokeExpression(new CodeVariableReferenceExpression("oComponentEnumerator"), "MoveNext"), new CodeSnippetStatement());
                // Transformed components are collected into a new list first, and the anchored
                // object's Components are cleared and refilled afterwards, so that collection is
                // not changed while its own enumerator is running.
                AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(List<WeltaRia.PKLibrary.IComponent>), "oNewComponents", new CodeObjectCreateExpression(typeof(List<WeltaRia.PKLibrary.IComponent>))));
                oForStatement.Statements.Add(new CodeExpressionStatement(new CodeMethodInvokeExpression(new CodeArgumentReferenceExpression("oNewComponents"), "Add", new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeVariableReferenceExpression("oComponentEnumerator"), "Current"), "GetTransformedComponent", new CodeArgumentReferenceExpression("oConversionMatrix")))));
                AnchorStatement.TrueStatements.Add(oForStatement);
                AnchorStatement.TrueStatements.Add(new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), "Components"), "Clear"));

                AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(IEnumerator<WeltaRia.PKLibrary.IComponent>), "oNewComponentEnumerator", new CodeMethodInvokeExpression(new CodeVariableReferenceExpression("oNewComponents"), "GetEnumerator")));
                CodeIterationStatement oNewComponentIterator = new CodeIterationStatement(new CodeSnippetStatement(), new CodeMethodInvokeExpression(new CodeVariableReferenceExpression("oNewComponentEnumerator"), "MoveNext"), new CodeSnippetStatement());
                oNewComponentIterator.Statements.Add(new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), "Components"), "Add", new CodePropertyReferenceExpression(new CodeVariableReferenceExpression("oNewComponentEnumerator"), "Current")));
                AnchorStatement.TrueStatements.Add(oNewComponentIterator);

                oRecalculateMethod.Statements.Add(AnchorStatement);
            }

            // Once the anchors are settled, the generated method calls
            // RecalcuatePropertiesFromComponents and then OnRecalculated, passing on the
            // template's RecalculationSource, LastRecalculationSource and RecalculationDirection
            // parameters.
            oRecalculateMethod.Statements.Add(new CodeMethodInvokeExpression(new CodeThisReferenceExpression(), "RecalcuatePropertiesFromComponents"));
            oRecalculateMethod.Statements.Add(new CodeMethodInvokeExpression(new CodeThisReferenceExpression(), "OnRecalculated", new CodeArgumentReferenceExpression("RecalculationSource"), new CodeArgumentReferenceExpression("LastRecalculationSource"), new CodeArgumentReferenceExpression("RecalculationDirection")));

            ReturnValue.Members.Add(oRecalculateMethod);


            // The generated DrawMeLayers returns the base class's layers followed by those of each
            // anchored object that is set, passing the same oALLayers by reference to every call.
            CodeMemberMethod oDrawMeLayersMethod = CoreRoutines.GenerateDrawMeLayersMethod();
            oDrawMeLayersMethod.Statements.Add(new CodeVariableDeclarationStatement(typeof(ArrayList), "ReturnValue", new CodeObjectCreateExpression(typeof(ArrayList))));
            oDrawMeLayersMethod.Statements.Add(new CodeMethodInvokeExpression(new CodeArgumentReferenceExpression("ReturnValue"), "AddRange", new CodeMethodInvokeExpression(new CodeBaseReferenceExpression(), "DrawMeLayers", new CodeDirectionExpression(FieldDirection.Ref, new CodeArgumentReferenceExpression("oALLayers")))));

            foreach (Elements.ConnectionPoint.AnchorConnectionPoint oAnchorPoint in this.AnchorPoints)
            {
                oDrawMeLayersMethod.Statements.Add(new CodeConditionStatement(new CodeBinaryOperatorExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), CodeBinaryOperatorType.IdentityInequality, new CodePrimitiveExpression(null)), new CodeStatement[] { new CodeExpressionStatement(new CodeMethodInvokeExpression(new CodeArgumentReferenceExpression("ReturnValue"), "AddRange", new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), "DrawMeLayers", new CodeDirectionExpression(FieldDirection.Ref, new CodeArgumentReferenceExpression("oALLayers"))))) }));
            }
            oDrawMeLayersMethod.Statements.Add(new CodeMethodReturnStatement(new CodeArgumentReferenceExpression("ReturnValue")));

            ReturnValue.Members.Add(oDrawMeLayersMethod);

            // The generated method returns the property IDs in list order as a new string array,
            // which is empty when the model has no properties.
            CodeMemberMethod oGetAllTELDATORPropertyNamesMethod = CoreRoutines.GenerateGetAllTELDATORPropertyNamesMethod();

            if (oGetAllTELDATORPropertyNamesMethod != null)
            {
                List<CodeExpression> TELDATORPropertyIDs = new List<CodeExpression>();
                foreach (Elements.Property.AProperty evalProperty in this.Properties)
                {
                    TELDATORPropertyIDs.Add(new CodePrimitiveExpression(evalProperty.ID));
                }
                oGetAllTELDATORPropertyNamesMethod.Statements.Add(new CodeMethodReturnStatement(new CodeArrayCreateExpression(new CodeTypeReference(typeof(string)), TELDATORPropertyIDs.ToArray())));
                ReturnValue.Members.Add(oGetAllTELDATORPropertyNamesMethod);
            }

            CodeMemberMethod oSetPropertyValueMethod = CoreRoutines.GenerateSetPropertyValueMethod(CoreRoutines.ConvertBindingListToArray<Elements.Property.AProperty>(this.Properties));

            if (oSetPropertyValueMethod != null) { ReturnValue.Members.Add(oSetPropertyValueMethod); }

            CodeMemberMethod oGetPropertyValueMethod = CoreRoutines.GenerateGetPropertyValueMethod(CoreRoutines.ConvertBindingListToArray<Elements.Property.AProperty>(this.Properties));

            if (oGetPropertyValueMethod != null) { ReturnValue.Members.Add(oGetPropertyValueMethod); }

            // The generated GetAllComponents returns this object's components transformed by
            // SourceMatrix, followed by the components of each anchored object that is set,
            // shifted onto the anchor and then transformed by SourceMatrix.
            CodeMemberMethod oGetAllComponentsMethod = CoreRoutines.GenerateGetAllComponentsMethod();

            if (oGetAllComponentsMethod != null)
            {
                oGetAllComponentsMethod.Statements.Add(new CodeVariableDeclarationStatement(typeof(List<WeltaRia.PKLibrary.IComponent>), "ReturnValue", new CodeObjectCreateExpression(typeof(List<WeltaRia.PKLibrary.IComponent>))));

                oGetAllComponentsMethod.Statements.Add(new CodeVariableDeclarationStatement(typeof(IEnumerator<WeltaRia.PKLibrary.IComponent>), "oComponentEnumerator", new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"), "GetEnumerator")));
                CodeIterationStatement oForStatement = new CodeIterationStatement(new CodeSnippetStatement(), new CodeMethodInvokeExpression(new CodeVariableReferenceExpression("oComponentEnumerator"), "MoveNext"), new CodeSnippetStatement());
                oForStatement.Statements.Add(new CodeExpressionStatement(new CodeMethodInvokeExpression(new CodeArgumentReferenceExpression("ReturnValue"), "Add", new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeVariableReferenceExpression("oComponentEnumerator"), "Current"), "GetTransformedComponent", new CodeArgumentReferenceExpression("SourceMatrix")))));
                oGetAllComponentsMethod.Statements.Add(oForStatement);

                foreach (Elements.ConnectionPoint.AnchorConnectionPoint oAnchorPoint in this.AnchorPoints)
                {
                    CodeConditionStatement AnchorStatement = new CodeConditionStatement(new CodeBinaryOperatorExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), CodeBinaryOperatorType.IdentityInequality, new CodePrimitiveExpression(null)));

                    AnchorStatement.TrueStatements.AddRange(oAnchorPoint.Point.GeneratePreStatements());
                    AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(float), "fSX", oAnchorPoint.Point.X.GenerateExpression()));
                    AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(float), "fEX", new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), oAnchorPoint.ConnectionPointID), "X")));
                    AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(float), "fSY", oAnchorPoint.Point.Y.GenerateExpression()));
                    AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(float), "fEY", new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), oAnchorPoint.ConnectionPointID), "Y")));
                    AnchorStatement.TrueStatements.AddRange(oAnchorPoint.Point.GeneratePostStatements());

                    // Matrix.Multiply and Translate prepend by default, so the identity first
                    // becomes SourceMatrix and the anchor offset is then placed in front of it.
                    // Points therefore move by the offset first and through SourceMatrix second.
                    // Example: an offset of (8, 4) with a SourceMatrix that scales by 2 sends (2,
                    // 1) to (10, 5) and then to (20, 10).
                    AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(Matrix), "oConversionMatrix", new CodeObjectCreateExpression(typeof(Matrix))));
                    AnchorStatement.TrueStatements.Add(new CodeMethodInvokeExpression(new CodeArgumentReferenceExpression("oConversionMatrix"), "Multiply", new CodeArgumentReferenceExpression("SourceMatrix")));
                    AnchorStatement.TrueStatements.Add(new CodeMethodInvokeExpression(new CodeArgumentReferenceExpression("oConversionMatrix"), "Translate", new CodeSnippetExpression("fSX - fEX"), new CodeSnippetExpression("fSY - fEY")));

                    AnchorStatement.TrueStatements.Add(new CodeVariableDeclarationStatement(typeof(IEnumerator<WeltaRia.PKLibrary.IComponent>), "oAnchorComponentEnumerator", new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeArgumentReferenceExpression(oAnchorPoint.ID), "Components"), "GetEnumerator")));

                    CodeIterationStatement oForStatement2 = new CodeIterationStatement(new CodeSnippetStatement(), new CodeMethodInvokeExpression(new CodeVariableReferenceExpression("oAnchorComponentEnumerator"), "MoveNext"), new CodeSnippetStatement());
                    oForStatement2.Statements.Add(new CodeExpressionStatement(new CodeMethodInvokeExpression(new CodeArgumentReferenceExpression("ReturnValue"), "Add", new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeVariableReferenceExpression("oAnchorComponentEnumerator"), "Current"), "GetTransformedComponent", new CodeVariableReferenceExpression("oConversionMatrix")))));
                    AnchorStatement.TrueStatements.Add(oForStatement2);

                    oGetAllComponentsMethod.Statements.Add(AnchorStatement);
                }

                oGetAllComponentsMethod.Statements.Add(new CodeMethodReturnStatement(new CodeArgumentReferenceExpression("ReturnValue")));
                ReturnValue.Members.Add(oGetAllComponentsMethod);
            }


            // Lists each anchor point as its ID paired with a PointD built from the point's X and
            // Y expressions, with the point's setup and cleanup statements around each entry.
            CodeMemberMethod oGetAllAncorPoints = CoreRoutines.GenerateGetAllAnchorPointsMethod();
            if (oGetAllAncorPoints != null)
            {
                oGetAllAncorPoints.Statements.Add(new CodeVariableDeclarationStatement(typeof(List<KeyValuePair<string, WeltaRia.PKLibrary.PointD>>), "ReturnValue", new CodeObjectCreateExpression(typeof(List<KeyValuePair<string, WeltaRia.PKLibrary.PointD>>))));
                foreach (Elements.ConnectionPoint.AnchorConnectionPoint oAnchorPoint in this.AnchorPoints)
                {
                    oGetAllAncorPoints.Statements.AddRange(oAnchorPoint.Point.GeneratePreStatements());
                    oGetAllAncorPoints.Statements.Add(new CodeMethodInvokeExpression(new CodeVariableReferenceExpression("ReturnValue"), "Add", new CodeObjectCreateExpression(typeof(KeyValuePair<string, WeltaRia.PKLibrary.PointD>), new CodePrimitiveExpression(oAnchorPoint.ID), new CodeObjectCreateExpression(typeof(WeltaRia.PKLibrary.PointD), oAnchorPoint.Point.X.GenerateExpression(), oAnchorPoint.Point.Y.GenerateExpression()))));
                    oGetAllAncorPoints.Statements.AddRange(oAnchorPoint.Point.GeneratePostStatements());
                }

                oGetAllAncorPoints.Statements.Add(new CodeMethodReturnStatement(new CodeArgumentReferenceExpression("ReturnValue")));
                ReturnValue.Members.Add(oGetAllAncorPoints);
            }

            // Connection points are listed the same way, taken from this model's own
            // ConnectionPoints only.
            CodeMemberMethod oGetAllConnectionPoints = CoreRoutines.GenerateGetAllConnectionPointsMethod();
            if (oGetAllConnectionPoints != null)
            {
                oGetAllConnectionPoints.Statements.Add(new CodeVariableDeclarationStatement(typeof(List<KeyValuePair<string, WeltaRia.PKLibrary.PointD>>), "ReturnValue", new CodeObjectCreateExpression(typeof(List<KeyValuePair<string, WeltaRia.PKLibrary.PointD>>))));
                foreach (Elements.ConnectionPoint.AConnectionPoint oPoint in this.ConnectionPoints)
                {
                    oGetAllConnectionPoints.Statements.AddRange(oPoint.Point.GeneratePreStatements());
                    oGetAllConnectionPoints.Statements.Add(new CodeMethodInvokeExpression(new CodeVariableReferenceExpression("ReturnValue"), "Add", new CodeObjectCreateExpression(typeof(KeyValuePair<string, WeltaRia.PKLibrary.PointD>), new CodePrimitiveExpression(oPoint.ID), new CodeObjectCreateExpression(typeof(WeltaRia.PKLibrary.PointD), oPoint.Point.X.GenerateExpression(), oPoint.Point.Y.GenerateExpression()))));
                    oGetAllConnectionPoints.Statements.AddRange(oPoint.Point.GeneratePostStatements());
                }

                oGetAllConnectionPoints.Statements.Add(new CodeMethodReturnStatement(new CodeArgumentReferenceExpression("ReturnValue")));
                ReturnValue.Members.Add(oGetAllConnectionPoints);
            }

            // The generated override forwards ReferencePoint and DestinationPoint to Translate on
            // each anchored object that is set.
            CodeMemberMethod oTranslateOverrideMethod = CoreRoutines.GenerateTranslateOverrideMethod();
            if (oTranslateOverrideMethod != null)
            {
                foreach (Elements.ConnectionPoint.AnchorConnectionPoint oAnchorPoint in this.AnchorPoints)
                {
                    CodeConditionStatement TranslateConIfStatement = new CodeConditionStatement(new CodeBinaryOperatorExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), CodeBinaryOperatorType.IdentityInequality, new CodePrimitiveExpression(null)));
                    TranslateConIfStatement.TrueStatements.Add(new CodeMethodInvokeExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), oAnchorPoint.ID), "Translate", new CodeArgumentReferenceExpression("ReferencePoint"), new CodeArgumentReferenceExpression("DestinationPoint")));
                    oTranslateOverrideMethod.Statements.Add(TranslateConIfStatement);
                }
                ReturnValue.Members.Add(oTranslateOverrideMethod);
            }

            return ReturnValue;
        }

        #endregion
    }

    #endregion
}

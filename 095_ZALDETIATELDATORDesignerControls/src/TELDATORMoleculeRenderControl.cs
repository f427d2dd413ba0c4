using ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements;
using ZALDETIA.TELDATORDesigner.Controls.MoleculeControls;
using ZALDETIA.TELDATORCore;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Collections.Generic;

using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.Mutator;
using ZALDETIA.TELDATORCore.Elements.Value.FormulaVariable;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORCore.Elements.Property;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Component.LineComponent;
using ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent;
using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;
using ZALDETIA.TELDATORCore.Elements.Component;
using ZALDETIA.TELDATORDesigner.Controls.GenericDEC;

namespace ZALDETIA.TELDATORDesigner.Controls
{
    /// <summary>
    /// This class allows for the visible representation of an TELDATOR structure using
    /// AMoleculeElements and their inherting objects.
    /// </summary>
    public partial class TELDATORMoleculeRenderControl : UserControl
    {
        #region "Delegates & Enums"

        public delegate void ElementTypeChangedHandler(object sender, ElementTypeChangedEventArgs e);

        #endregion

        #region "Private Values"
        /// <summary>
        /// Maps each generated atom to the element it displays. It is rebuilt by every
        /// GenerateAtomFromTELDATORElement call, and an atom is added only after all of its children.
        /// </summary>
        public Dictionary<AMoleculeElement, AEDMLElement> oMoleculeToTELDATORBinding = new Dictionary<AMoleculeElement,AEDMLElement>();
        /// <summary>
        /// Maps each edit group, nested ones included, to the element its fields update. Entries
        /// are added by GenerateEntryGroup.
        /// </summary>
        public Dictionary<EntryFieldGroupControl, AEDMLElement> oEntryGroupToTELDATORBinding = new Dictionary<EntryFieldGroupControl, AEDMLElement>();
        /// <summary>
        /// A BindingList so that additions and deletions raise ListChanged and relayout the
        /// diagram.
        /// </summary>
        private BindingList<AEDMLElement> oSourceElements = new BindingList<AEDMLElement>();
        private bool bChangingType = false;

        /// <summary>
        /// Raised once for every slot in the tree where an old element is replaced by its converted
        /// element.
        /// </summary>
        public event ElementTypeChangedHandler ElementTypeChanged;        
        #endregion

        #region "Public Properties"

        /// <summary>
        /// Gets the source elements to be visually displayed in the AMoleculeElement form.
        /// </summary>
        /// <value>The source elements.</value>
        public BindingList<AEDMLElement> SourceElements {
            // This is the live list. Adding to or removing from it through this property relayouts
            // the diagram through the ListChanged handler.
            get { return oSourceElements; }
        }
        #endregion

        #region "Constructors"

        /// <summary>
        /// Initializes a new instance of the <see cref="TELDATORMoleculeRenderControl"/> class.
        /// </summary>
        public TELDATORMoleculeRenderControl()
        {
            InitializeComponent();
            // Subscribing after InitializeComponent means oMoleculeRenderControl already exists
            // when the first ItemAdded triggers a layout. The list is empty at this point, so no
            // layout runs yet.
            oSourceElements.ListChanged += new ListChangedEventHandler(oSourceProperties_ListChanged);          
        }
        #endregion

        #region " Public Routines "
        /// <summary>
        /// Generates an AMoleculeElement type object based on the given AEDMLElement object. 
        /// </summary>
        /// <param name="SourceElement">The source AEDMLElement object.</param>
        /// <returns>An AMoleculeElement type object.</returns>
        public AtomMoleculeElement GenerateAtomFromTELDATORElement(AEDMLElement SourceElement)
        {
            AtomMoleculeElement RetVal = null;
            
            // The binding map is emptied on every call, so when this method returns it holds only
            // the atoms built for this SourceElement. Bindings made by an earlier call for another
            // root are dropped. Lookups in the menu, label and edit handlers therefore only find
            // atoms of the tree generated last.
            oMoleculeToTELDATORBinding.Clear();

            // Only these six kinds are handled as roots.
            switch (SourceElement.TELDATORElementType)
            {
                case TELDATORElementTypes.Model:
                    RetVal = GenerateAtomFromModel((AModel)SourceElement);
                    break;
                case TELDATORElementTypes.Property:
                    RetVal = GenerateAtomFromProperty((AProperty)SourceElement);
                    break;
                case TELDATORElementTypes.Value:
                    RetVal = GenerateAtomFromValue((AValue)SourceElement);
                    break;
                case TELDATORElementTypes.Mutator:
                    RetVal = GenerateAtomFromMutator((AMutator)SourceElement);
                    break;
                case TELDATORElementTypes.Component:
                    RetVal = GenerateAtomFromComponent((AComponent)SourceElement);
                    break;
                case TELDATORElementTypes.ConnectionPoint:
                    RetVal = GenerateAtomFromConnectionPoint((AConnectionPoint)SourceElement);
                    break;
            }

            // Positioning runs once on the finished root, after every nested atom and electron
            // exists. Every root gets the same two constants; 7.0685835 − 0.7853982 = 6.2831853,
            // which is 2π.
            RetVal.AutoPositionElements(0.7853982f, 7.0685835f);


            return RetVal;
        }

        /// <summary>
        /// Updates the molecule layout for this instance.
        /// </summary>
        private void UpdateMoleculeLayout() {
            // The atoms are cleared first so each pass starts empty, and removed source elements
            // leave nothing behind. Every atom is rebuilt as a new object, so references to
            // earlier atoms no longer match.
            oMoleculeRenderControl.Atoms.Clear();
            AtomMoleculeElement oAtom;

            // One root atom per entry in SourceElements, in list order.
            foreach (var Source in oSourceElements) {
                oAtom = GenerateAtomFromTELDATORElement(Source);

                // Only non-null atoms are handed to the render control.
                if (oAtom.IsNotNull()) {
                    oMoleculeRenderControl.Atoms.Add(oAtom);
                }
            }

        }
        #endregion

        #region "Private Molecule Generation Routines"
        /// <summary>
        /// Generates an AtomMoleculeElement from the given AModel object.
        /// </summary>
        /// <param name="SourceModel">The source model object.</param>
        /// <returns>An AMoleculeElement type object.</returns>
        public AtomMoleculeElement GenerateAtomFromModel(AModel SourceModel)
        {
            AtomMoleculeElement RetVal = new AtomMoleculeElement();
            RetVal.Name = "Model";
            // The model root is the largest atom. The other kinds use 200, 150, 100 or 70.
            RetVal.Diameter = 1000;
            RetVal.ID = SourceModel.UniqueID;
            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ID", 15, 0, 
                GenerateGenericLabel("ID", SourceModel.ID)
                ));

            // Only SimpleModel adds content beyond the ID.
            switch (SourceModel.Type)
            {
                case ModelTypes.SimpleModel:
                    SimpleModel oSimpleModel = (SimpleModel)SourceModel;
                    
                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "InheritedType", 10, 0,
                        GenerateGenericLabel("InheritedType", oSimpleModel.InheritedType)
                        ));

                    foreach (AProperty oProperty in oSimpleModel.Properties)
                    {
                        // Electron names are prefixed with "P: " and the property ID, so sibling
                        // properties can be told apart.
                        RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "P: " + oProperty.ID, 10, 0,
                            GenerateAtomFromProperty(oProperty)
                            ));
                    }

                    foreach (AComponent oComponent in oSimpleModel.Components)
                    {
                        RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "C", 10, 0,
                            GenerateAtomFromComponent(oComponent)
                            ));
                    }

                    break;
            }


            return RetVal;
        }

        /// <summary>
        /// Generates an AtomMoleculeElement from the given AProperty object.
        /// </summary>
        /// <param name="SourceProperty">The source property object.</param>
        /// <returns>An AMoleculeElement type object.</returns>
        public AtomMoleculeElement GenerateAtomFromProperty(AProperty SourceProperty)
        {
            AtomMoleculeElement RetVal = new AtomMoleculeElement();
            RetVal.Name = "Property";
            RetVal.Diameter = 200;
            RetVal.ID = SourceProperty.UniqueID;

            // Every property shows ID and ValueType before its type-specific electrons. Both
            // labels apply to the property itself through UpdateTELDATORProperty.
            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ID", 15, 0,
                GenerateGenericLabel("ID", SourceProperty.ID)
                ));

            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ValueType", 10, 0,
                GenerateGenericLabel("ValueType", SourceProperty.ValueType)
                ));

            switch (SourceProperty.Type)
            {
                case PropertyTypes.StandardProperty:
                    StandardProperty oStandardProperty = (StandardProperty)SourceProperty;
                    RetVal.Name = "Standard Property";

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "FieldName", 10, 0,
                        GenerateGenericLabel("FieldName", oStandardProperty.FieldName)
                        ));

                    // The default value is optional; a null one adds no electron.
                    if (oStandardProperty.DefaultValue.IsNotNull())
                    {
                        RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "DefaultValue", 10, 0,
                            GenerateAtomFromValue(oStandardProperty.DefaultValue)
                            ));
                    }

                    break;

                case PropertyTypes.CustomProperty:
                    CustomProperty oCustomProperty = (CustomProperty)SourceProperty;
                    RetVal.Name = "Custom Property";

                    // Get value and set mutator are each optional and added only when set.
                    if (oCustomProperty.GetValue.IsNotNull())
                    {
                        RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "GetValue", 10, 0,
                            GenerateAtomFromValue(oCustomProperty.GetValue)
                            ));
                    }

                    if (oCustomProperty.SetMutator.IsNotNull())
                    {
                        RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "SetMutator", 10, 0,
                            GenerateAtomFromMutator(oCustomProperty.SetMutator)
                            ));
                    }

                    break;
                case PropertyTypes.GenericProperty:
                    GenericProperty oGenericProperty = (GenericProperty)SourceProperty;
                    RetVal.Name = "Generic Property";

                    break;
            }

            // Every atom except the model root gets the handler. The handler has an empty body.
            RetVal.ElectronPropertyChanged += new AtomMoleculeElement.ElectronPropertyChangedHandler(Atom_ElectronPropertyChanged);
            // Children are generated and bound first, so nested atoms enter the map before their
            // parent. The atom is created in this method, so the key is new.
            oMoleculeToTELDATORBinding.Add(RetVal, SourceProperty);
            return RetVal;
        }

        /// <summary>
        /// Generates an AtomMoleculeElement from the given AValue object.
        /// </summary>
        /// <param name="SourceValue">The source value object.</param>
        /// <returns>An AMoleculeElement type object.</returns>
        public AtomMoleculeElement GenerateAtomFromValue(AValue SourceValue)
        {
            AtomMoleculeElement RetVal = new AtomMoleculeElement();
            RetVal.Name = "Value";
            RetVal.Diameter = 100;
            RetVal.FillBrush = Brushes.LightGreen;
            // The atom ID is the element's UniqueID; reselection after a type change and Add
            // Variable both look atoms up by it.
            RetVal.ID = SourceValue.UniqueID;

            switch (SourceValue.Type)
            {
                case ValueTypes.StaticValue:
                    StaticValue oStaticValue = (StaticValue)SourceValue;
                    RetVal.Name = "Static Value";

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Value", 10, 0,
                        GenerateGenericLabel("Value", oStaticValue.Value)
                        ));
                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ValueType", 10, 0,
                        GenerateGenericLabel("ValueType", oStaticValue.ValueType)
                        ));

                    break;

                case ValueTypes.PropertyBinding:
                    PropertyBindingValue oPropertyBindingValue = (PropertyBindingValue)SourceValue;
                    RetVal.Name = "Property Binding Value";

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "TargetElement", 10, 0,
                        GenerateGenericLabel("TargetElement", oPropertyBindingValue.TargetElement)
                        ));

                    // The target property appears as a full property atom bound to that property.
                    // Its labels edit the target property itself.
                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "TargetProperty", 10, 0,
                        GenerateAtomFromProperty(oPropertyBindingValue.TargetProperty)
                        ));

                    break;

                case ValueTypes.Formula:
                    FormulaValue oFormulaValue = (FormulaValue)SourceValue;
                    RetVal.Name = "Formula Value";

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Formula", 20, 0,
                        GenerateGenericLabel("Formula", oFormulaValue.Formula)
                        ));

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ValueType", 10, 0,
                        GenerateGenericLabel("ValueType", oFormulaValue.ValueType)
                        ));

                    foreach (AFormulaVariable oFormulaVariable in oFormulaValue.Variables)
                    {
                        RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "V: " + oFormulaVariable.ID, 10, 0,
                            GenerateAtomFromFormulaVariable(oFormulaVariable)
                            ));
                    }

                    break;
                case ValueTypes.SetValue:
                    SetValue oSetValue = (SetValue)SourceValue;
                    RetVal.Name = "Set Value";

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ValueType", 10, 0,
                        GenerateGenericLabel("ValueType", oSetValue.ValueType)
                        ));
                    break;
            }

            RetVal.ElectronPropertyChanged += new AtomMoleculeElement.ElectronPropertyChangedHandler(Atom_ElectronPropertyChanged);
            oMoleculeToTELDATORBinding.Add(RetVal, SourceValue);
            return RetVal;
        }

        /// <summary>
        /// Generates an AtomMoleculeElement from the given AMutator object.
        /// </summary>
        /// <param name="SourceMutator">The source mutator object.</param>
        /// <returns>An AMoleculeElement type object.</returns>
        public AtomMoleculeElement GenerateAtomFromMutator(AMutator SourceMutator)
        {
            AtomMoleculeElement RetVal = new AtomMoleculeElement();
            RetVal.Name = "Mutator";
            RetVal.Diameter = 100;
            RetVal.FillBrush = Brushes.OrangeRed;
            RetVal.ID = SourceMutator.UniqueID;

            switch (SourceMutator.Type)
            {
                case MutatorTypes.PropertyMutator:
                    PropertyMutator oPropertyMutator = (PropertyMutator)SourceMutator;
                    RetVal.Name = "Property Mutator";

                    // The mutator's target is drawn as a value atom; UpdateSourceElements expects
                    // that slot to hold a PropertyBindingValue.
                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "TargetProperty", 10, 0,
                        GenerateAtomFromValue(oPropertyMutator.TargetProperty)
                        ));

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "MutationValue", 10, 0,
                        GenerateAtomFromValue(oPropertyMutator.MutationValue)
                        ));

                    break;
            }

            RetVal.ElectronPropertyChanged += new AtomMoleculeElement.ElectronPropertyChangedHandler(Atom_ElectronPropertyChanged);
            oMoleculeToTELDATORBinding.Add(RetVal, SourceMutator);
            return RetVal;
        }

        /// <summary>
        /// Generates an AtomMoleculeElement from the given AComponent object.
        /// </summary>
        /// <param name="SourceComponent">The source component object.</param>
        /// <returns>An AMoleculeElement type object.</returns>
        public AtomMoleculeElement GenerateAtomFromComponent(AComponent SourceComponent)
        {
            AtomMoleculeElement RetVal = new AtomMoleculeElement();
            RetVal.Name = "Component";
            RetVal.Diameter = 200;
            RetVal.FillBrush = Brushes.Purple;
            RetVal.ID = SourceComponent.UniqueID;

            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ID", 15, 0,
                GenerateGenericLabel("ID", SourceComponent.ID)
                ));

            switch (SourceComponent.Type)
            {
                case ComponentTypes.LineComponent:
                    ALineComponent oLineComponent = (ALineComponent)SourceComponent;

                    // Shows the enum name of the line subtype as text.
                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "LineType", 15, 0,
                        GenerateGenericLabel("LineType", oLineComponent.LineComponentType.ToString())
                        ));

                    // Each LineComponentTypes value is assumed to match the runtime class;
                    // LastPoint corresponds to LastPointLengthAngleLineComponent. A mismatch
                    // throws InvalidCastException.
                    switch (oLineComponent.LineComponentType)
                    {
                        case LineComponentTypes.StartPointEndPoint:
                            StartPointEndPointLineComponent oStartPointEndPointLineComponent = (StartPointEndPointLineComponent)SourceComponent;

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "StartPoint", 10, 0,
                                GenerateAtomFromPoint(oStartPointEndPointLineComponent.StartPoint)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "EndPoint", 10, 0,
                                GenerateAtomFromPoint(oStartPointEndPointLineComponent.EndPoint)
                                ));

                            break;

                        case LineComponentTypes.StartPointLengthAngle:
                            StartPointLengthAngleLineComponent oStartPointLengthAngleLineComponent = (StartPointLengthAngleLineComponent)SourceComponent;

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "StartPoint", 10, 0,
                                GenerateAtomFromPoint(oStartPointLengthAngleLineComponent.StartPoint)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Length", 10, 0,
                                GenerateAtomFromValue(oStartPointLengthAngleLineComponent.Length)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Angle", 10, 0,
                                GenerateAtomFromValue(oStartPointLengthAngleLineComponent.Angle)
                                ));

                            break;

                        case LineComponentTypes.LastPoint:
                            LastPointLengthAngleLineComponent oLastPointLengthAngleLineComponent = (LastPointLengthAngleLineComponent)SourceComponent;

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Length", 10, 0,
                                GenerateAtomFromValue(oLastPointLengthAngleLineComponent.Length)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Angle", 10, 0,
                                GenerateAtomFromValue(oLastPointLengthAngleLineComponent.Angle)
                                ));

                            break;
                    }

                    break;

                case ComponentTypes.RadiusComponent:
                    ARadiusComponent oRadiusComponent = (ARadiusComponent)SourceComponent;
                    RetVal.Name = "Radius Component";

                    // As with lines, each RadiusComponentTypes value must match the runtime class
                    // for its cast to succeed.
                    switch (oRadiusComponent.RadiusComponentType)
                    {
                        case RadiusComponentTypes.CenterPointRadiusStartEndRadiusComponent:
                            CenterPointRadiusStartEndRadiusComponentRadiusComponent oCenterPointRadiusStartEndRadiusComponent = (CenterPointRadiusStartEndRadiusComponentRadiusComponent)SourceComponent;

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "CenterPoint", 10, 0,
                                GenerateAtomFromPoint(oCenterPointRadiusStartEndRadiusComponent.CenterPoint)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Radius", 10, 0,
                                GenerateAtomFromValue(oCenterPointRadiusStartEndRadiusComponent.Radius)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "StartAngle", 10, 0,
                                GenerateAtomFromValue(oCenterPointRadiusStartEndRadiusComponent.StartAngle)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "EndAngle", 10, 0,
                                GenerateAtomFromValue(oCenterPointRadiusStartEndRadiusComponent.EndAngle)
                                ));

                            break;

                        case RadiusComponentTypes.StartPointRadiusEndPointRadiusComponent:
                            StartPointRadiusEndPointRadiusComponent oStartPointRadiusEndPointRadiusComponent = (StartPointRadiusEndPointRadiusComponent)SourceComponent;

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "StartPoint", 10, 0,
                                GenerateAtomFromPoint(oStartPointRadiusEndPointRadiusComponent.StartPoint)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Radius", 10, 0,
                                GenerateAtomFromValue(oStartPointRadiusEndPointRadiusComponent.Radius)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "EndPoint", 10, 0,
                                GenerateAtomFromPoint(oStartPointRadiusEndPointRadiusComponent.EndPoint)
                                ));

                            break;

                        case RadiusComponentTypes.LastPointRadiusEndPointRadiusComponent:
                            LastPointRadiusEndPointRadiusComponent oLastPointRadiusEndPointRadiusComponent = (LastPointRadiusEndPointRadiusComponent)SourceComponent;

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Radius", 10, 0,
                                GenerateAtomFromValue(oLastPointRadiusEndPointRadiusComponent.Radius)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "EndPoint", 10, 0,
                                GenerateAtomFromPoint(oLastPointRadiusEndPointRadiusComponent.EndPoint)
                                ));

                            break;

                        case RadiusComponentTypes.LastPointRadiusStartAngleEndAngleRadiusComponent:
                            LastPointRadiusStartAngleEndAngleRadiusComponent oLastPointRadiusStartAngleEndAngleRadiusComponent = (LastPointRadiusStartAngleEndAngleRadiusComponent)SourceComponent;

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Radius", 10, 0,
                                GenerateAtomFromValue(oLastPointRadiusStartAngleEndAngleRadiusComponent.Radius)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "StartAngle", 10, 0,
                                GenerateAtomFromValue(oLastPointRadiusStartAngleEndAngleRadiusComponent.StartAngle)
                                ));

                            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "EndAngle", 10, 0,
                                GenerateAtomFromValue(oLastPointRadiusStartAngleEndAngleRadiusComponent.EndAngle)
                                ));

                            break;
                    }


                    break;
            }

            RetVal.ElectronPropertyChanged += new AtomMoleculeElement.ElectronPropertyChangedHandler(Atom_ElectronPropertyChanged);
            oMoleculeToTELDATORBinding.Add(RetVal, SourceComponent);
            return RetVal;
        }

        /// <summary>
        /// Generates an AtomMoleculeElement from the given TwoDimensionalPointElement object.
        /// </summary>
        /// <param name="SourcePoint">The source point object.</param>
        /// <returns>An AMoleculeElement type object.</returns>
        public AtomMoleculeElement GenerateAtomFromPoint(TwoDimensionalPoint SourcePoint)
        {
            AtomMoleculeElement RetVal = new AtomMoleculeElement();
            RetVal.Name = "Point";
            RetVal.Diameter = 100;
            RetVal.FillBrush = Brushes.Firebrick;
            RetVal.ID = SourcePoint.UniqueID;

            // X and Y are values, so each coordinate is drawn as its own value atom of whatever
            // value type it holds.
            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "X", 10, 0,
                GenerateAtomFromValue(SourcePoint.X)
                ));

            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Y", 10, 0,
                GenerateAtomFromValue(SourcePoint.Y)
                ));

            RetVal.ElectronPropertyChanged += new AtomMoleculeElement.ElectronPropertyChangedHandler(Atom_ElectronPropertyChanged);
            oMoleculeToTELDATORBinding.Add(RetVal, SourcePoint);
            return RetVal;
        }

        /// <summary>
        /// Generates an AtomMoleculeElement from the given AFormulaVariableElement object.
        /// </summary>
        /// <param name="SourceVariable">The source variable object.</param>
        /// <returns>An AMoleculeElement type object.</returns>
        public AtomMoleculeElement GenerateAtomFromFormulaVariable(AFormulaVariable SourceVariable)
        {
            AtomMoleculeElement RetVal = new AtomMoleculeElement();
            RetVal.Name = "Formula Variable";
            RetVal.Diameter = 70;
            RetVal.FillBrush = Brushes.PaleVioletRed;
            RetVal.ID = SourceVariable.UniqueID;

            switch (SourceVariable.Type)
            {
                case FormulaVariableTypes.StandardFormulaVariable:
                    StandardFormulaVariable oStandardFormulaVariable = (StandardFormulaVariable)SourceVariable;
                    RetVal.Name = "Standard Variable";

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ID", 15, 0,
                        GenerateGenericLabel("ID", oStandardFormulaVariable.ID)
                        ));

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Value", 10, 0,
                        GenerateAtomFromValue(oStandardFormulaVariable.Value)
                        ));

                    break;
            }

            RetVal.ElectronPropertyChanged += new AtomMoleculeElement.ElectronPropertyChangedHandler(Atom_ElectronPropertyChanged);
            oMoleculeToTELDATORBinding.Add(RetVal, SourceVariable);
            return RetVal;
        }

        /// <summary>
        /// Generates an AtomMoleculeElement from the given AConnectionPoint object.
        /// </summary>
        /// <param name="SourceConnectionPoint">The source connection point object.</param>
        /// <returns>An AMoleculeElement type object.</returns>
        public AtomMoleculeElement GenerateAtomFromConnectionPoint(AConnectionPoint SourceConnectionPoint)
        {
            AtomMoleculeElement RetVal = new AtomMoleculeElement();
            RetVal.Name = "Connection Point";
            RetVal.Diameter = 150;
            RetVal.ID = SourceConnectionPoint.UniqueID;

            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ID", 15, 0,
                GenerateGenericLabel("ID", SourceConnectionPoint.ID)
                ));

            // The Point electron is added before the subtype switch, so Generic and Anchor
            // connection points both show a location.
            RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "Point", 10, 0,
                GenerateAtomFromPoint(SourceConnectionPoint.Point)
                ));

            switch (SourceConnectionPoint.Type)
            {
                case ConnectionPointTypes.GenericConnectionPoint:
                    GenericConnectionPoint oGenericConnectionPoint = (GenericConnectionPoint)SourceConnectionPoint;
                    RetVal.Name = "Generic Connection Point";

                    break;

                case ConnectionPointTypes.AnchorConnectionPoint:
                    AnchorConnectionPoint oAnchorConnectionPoint = (AnchorConnectionPoint)SourceConnectionPoint;
                    RetVal.Name = "Anchor Connection Point";

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ModelType", 10, 0,
                        GenerateGenericLabel("ModelType", oAnchorConnectionPoint.ModelType)
                        ));

                    RetVal.Electrons.Add(new ElectronMoleculeElement(RetVal, "ConnectionPointID", 10, 0,
                        GenerateGenericLabel("ConnectionPointID", oAnchorConnectionPoint.ConnectionPointID)
                        ));

                    break;

            }

            RetVal.ElectronPropertyChanged += new AtomMoleculeElement.ElectronPropertyChangedHandler(Atom_ElectronPropertyChanged);
            oMoleculeToTELDATORBinding.Add(RetVal, SourceConnectionPoint);
            return RetVal;
        }

        /// <summary>
        /// Generates the generic label.
        /// </summary>
        /// <param name="SourceName">Name of the source.</param>
        /// <param name="SourceValue">The source value.</param>
        /// <returns></returns>
        public LabelElement GenerateGenericLabel(string SourceName, string SourceValue)
        {
            LabelElement RetVal = new LabelElement(SourceName, SourceValue, new SizeF(100, 20));
            // Label_TextChanged passes the label's Name to UpdateTELDATORElement as the property name.
            // The switches there match on strings such as "ID", "ValueType" and "FieldName", and
            // the names given to this method across the file use those same strings. An edit under
            // a name that no switch matches changes nothing.
            RetVal.TextChanged += new LabelElement.TextChangedHandler(Label_TextChanged);
            return RetVal;
        }

        #endregion

        #region "Update TELDATOR Routings"

        /// <summary>
        /// Updates a given AEDMLElement object the given property and value. 
        /// </summary>
        /// <param name="SourceElement">The source item to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORElement(ref AEDMLElement SourceElement, string PropertyName, object Value)
        {
            // Dispatches on TELDATORElementType and casts to the matching base class; a kind that
            // disagrees with the runtime class throws InvalidCastException. Each branch copies the
            // possibly replaced object back through ref, so the caller sees a converted element.
            // Kinds without a branch, such as Point, are left untouched.
            switch (SourceElement.TELDATORElementType)
            {
                case TELDATORElementTypes.Model:
                    AModel oModel = (AModel)SourceElement;
                    UpdateTELDATORModel(ref oModel, PropertyName, Value);
                    SourceElement = oModel;
                    break;
                case TELDATORElementTypes.Property:
                    AProperty oProperty = (AProperty)SourceElement;
                    UpdateTELDATORProperty(ref oProperty, PropertyName, Value);
                    SourceElement = oProperty;
                    break;
                case TELDATORElementTypes.Value:
                    AValue oValue = (AValue)SourceElement;
                    UpdateTELDATORValue(ref oValue, PropertyName, Value);
                    SourceElement = oValue;
                    break;
                case TELDATORElementTypes.Mutator:
                    AMutator oMutator = (AMutator)SourceElement;
                    UpdateTELDATORMutator(ref oMutator, PropertyName, Value);
                    SourceElement = oMutator;
                    break;
                case TELDATORElementTypes.FormulaVariable:
                    AFormulaVariable oFormulaVariable = (AFormulaVariable)SourceElement;
                    UpdateTELDATORFormulaVariable(ref oFormulaVariable, PropertyName, Value);
                    SourceElement = oFormulaVariable;
                    break;
                case TELDATORElementTypes.Component:
                    AComponent oComponent = (AComponent)SourceElement;
                    UpdateTELDATORComponent(ref oComponent, PropertyName, Value);
                    SourceElement = oComponent;
                    break;
                case TELDATORElementTypes.ConnectionPoint:
                    AConnectionPoint oConnectionPoint = (AConnectionPoint)SourceElement;
                    UpdateTELDATORConnectionPoint(ref oConnectionPoint, PropertyName, Value);
                    SourceElement = oConnectionPoint;
                    break;
            }
        }

        /// <summary>
        /// Updates the given AModel object the given property name and value. 
        /// </summary>
        /// <param name="SourceModel">The source model to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORModel(ref AModel SourceModel, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "ID":
                    // Value.ToString() throws NullReferenceException on a null Value. Every string
                    // setter in these update routines shares that precondition.
                    SourceModel.ID = Value.ToString();
                    break;
            }

            // The shared ID is handled first, then the same name is offered to the subtype. A name
            // that no switch matches is ignored without error.
            switch (SourceModel.Type)
            {
                case ModelTypes.SimpleModel:
                    SimpleModel oSimpleModel = (SimpleModel)SourceModel;
                    UpdateTELDATORGenericModel(ref oSimpleModel, PropertyName, Value);
                    SourceModel = oSimpleModel;
                    break;
            }
        }

        /// <summary>
        /// Updates the given SimpleModel object the given property name and value. 
        /// </summary>
        /// <param name="SourceModel">The source model to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORGenericModel(ref SimpleModel SourceModel, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "InheritedType":
                    SourceModel.InheritedType = Value.ToString();
                    break;
            }


        }

        /// <summary>
        /// Updates the given AProperty object the given property name and value. 
        /// </summary>
        /// <param name="SourceProperty">The source property to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORProperty(ref AProperty SourceProperty, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "ID":
                    SourceProperty.ID = Value.ToString();
                    break;
                case "Type":
                    // Value must be a boxed PropertyTypes here. A string, such as an entry field's
                    // Text, fails the unboxing cast with InvalidCastException. ConvertType may
                    // return a different object; it replaces SourceProperty for the rest of this
                    // method and, through ref, for the caller.
                    SourceProperty = SourceProperty.ConvertType((PropertyTypes)Value);
                    break;
                case "ValueType":
                    SourceProperty.ValueType = Value.ToString();
                    break;
            }

            // Dispatch happens on the type after any conversion above. A property just converted
            // to StandardProperty therefore also gets the subtype update under the same
            // PropertyName. Only StandardProperty has subtype fields to set.
            switch (SourceProperty.Type)
            {
                case PropertyTypes.StandardProperty:
                    StandardProperty oStandardProperty = (StandardProperty)SourceProperty;
                    UpdateTELDATORStandardProperty(ref oStandardProperty, PropertyName, Value);
                    SourceProperty = oStandardProperty;
                    break;
            }
        }

        /// <summary>
        /// Updates the given StandardProperty object the given property name and value. 
        /// </summary>
        /// <param name="SourceProperty">The source property to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORStandardProperty(ref StandardProperty SourceProperty, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "FieldName":
                    SourceProperty.FieldName = Value.ToString();
                    break;
            }
        }

        /// <summary>
        /// Updates the given AValue object the given property name and value. 
        /// </summary>
        /// <param name="SourceValue">The source value to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORValue(ref AValue SourceValue, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "Type":
                    // As with properties, Value must be a boxed ValueTypes, and the converted
                    // object replaces SourceValue before the subtype dispatch below.
                    SourceValue = SourceValue.ConvertType((ValueTypes)Value);
                    break;
            }

            // The subtype switch runs on every call, not only after a conversion. It is how
            // "Value", "ValueType", "Formula" and "TargetElement" reach the right concrete class.
            switch (SourceValue.Type)
            {
                case ValueTypes.StaticValue:
                    StaticValue oStaticValue = (StaticValue)SourceValue;
                    UpdateTELDATORStaticValue(ref oStaticValue, PropertyName, Value);
                    SourceValue = oStaticValue;
                    break;
                case ValueTypes.PropertyBinding:
                    PropertyBindingValue oPropertyBindingValue = (PropertyBindingValue)SourceValue;
                    UpdateTELDATORPropertyBindingValue(ref oPropertyBindingValue, PropertyName, Value);
                    SourceValue = oPropertyBindingValue;
                    break;
                case ValueTypes.Formula:
                    FormulaValue oFormulaValue = (FormulaValue)SourceValue;
                    UpdateTELDATORFormulaValue(ref oFormulaValue, PropertyName, Value);
                    SourceValue = oFormulaValue;
                    break;
                case ValueTypes.SetValue:
                    SetValue oSetValue = (SetValue)SourceValue;
                    UpdateTELDATORSetValue(ref oSetValue, PropertyName, Value);
                    SourceValue = oSetValue;
                    break;
                case ValueTypes.NewInstance:
                    NewInstanceValue oNewInstanceValue = (NewInstanceValue)SourceValue;
                    UpdateTELDATORNewInstanceValue(ref oNewInstanceValue, PropertyName, Value);
                    SourceValue = oNewInstanceValue;
                    break;
            }
        }

        /// <summary>
        /// Updates the given StaticValue object the given property name and value. 
        /// </summary>
        /// <param name="SourceValue">The source value to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORStaticValue(ref StaticValue SourceValue, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "Value":
                    SourceValue.Value = Value.ToString();
                    break;
                case "ValueType":
                    SourceValue.ValueType = Value.ToString();
                    break;
            }
        }

        /// <summary>
        /// Updates the given PropertyBindingValue object the given property name and value. 
        /// </summary>
        /// <param name="SourceValue">The source value to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORPropertyBindingValue(ref PropertyBindingValue SourceValue, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "TargetElement":
                    SourceValue.TargetElement = Value.ToString();
                    break;
            }
        }

        /// <summary>
        /// Updates the given FormulaValue object the given property name and value. 
        /// </summary>
        /// <param name="SourceValue">The source value to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORFormulaValue(ref FormulaValue SourceValue, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "Formula":
                    SourceValue.Formula = Value.ToString();
                    break;
                case "ValueType":
                    SourceValue.ValueType = Value.ToString();
                    break;
            }
        }

        /// <summary>
        /// Updates the given SetValue object the given property name and value. 
        /// </summary>
        /// <param name="SourceValue">The source value to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORSetValue(ref SetValue SourceValue, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "ValueType":
                    SourceValue.ValueType = Value.ToString();
                    break;
            }
        }

        /// <summary>
        /// Updates the given NewInstanceValue object the given property name and value. 
        /// </summary>
        /// <param name="SourceValue">The source value to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORNewInstanceValue(ref NewInstanceValue SourceValue, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "ValueType":
                    SourceValue.ValueType = Value.ToString();
                    break;
            }
        }

        /// <summary>
        /// Updates the given AMutator object the given property name and value. 
        /// </summary>
        /// <param name="SourceMutator">The source mutator to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORMutator(ref AMutator SourceMutator, string PropertyName, object Value)
        {
        }

        /// <summary>
        /// Updates the given AFormulaVariable object the given property name and value. 
        /// </summary>
        /// <param name="SourceVariable">The source variable to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORFormulaVariable(ref AFormulaVariable SourceVariable, string PropertyName, object Value)
        {
            switch (SourceVariable.Type)
            {
                case FormulaVariableTypes.StandardFormulaVariable:
                    StandardFormulaVariable oStandardFormulaVariable = (StandardFormulaVariable)SourceVariable;
                    UpdateTELDATORStandardFormulaVariable(ref oStandardFormulaVariable, PropertyName, Value);
                    SourceVariable = oStandardFormulaVariable;
                    break;
            }
        }

        /// <summary>
        /// Updates the given StandardFormulaVariable object the given property name and value. 
        /// </summary>
        /// <param name="SourceVariable">The source variable to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORStandardFormulaVariable(ref StandardFormulaVariable SourceVariable, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "ID":
                    SourceVariable.ID = Value.ToString();
                    break;
            }
        }

        /// <summary>
        /// Updates the given AComponent object the given property name and value. 
        /// </summary>
        /// <param name="SourceComponent">The source component to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORComponent(ref AComponent SourceComponent, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "ID":
                    SourceComponent.ID = Value.ToString();
                    break;
            }
        }

        /// <summary>
        /// Updates the given AConnectionPoint object the given property name and value. 
        /// </summary>
        /// <param name="SourceConnectionPoint">The source connection point to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORConnectionPoint(ref AConnectionPoint SourceConnectionPoint, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "ID":
                    SourceConnectionPoint.ID = Value.ToString();
                    break;
            }

            switch (SourceConnectionPoint.Type)
            {
                case ConnectionPointTypes.AnchorConnectionPoint:
                    AnchorConnectionPoint oAnchorConnectionPoint = (AnchorConnectionPoint)SourceConnectionPoint;
                    UpdateTELDATORAnchorConnectionPoint(ref oAnchorConnectionPoint, PropertyName, Value);
                    SourceConnectionPoint = oAnchorConnectionPoint;
                    break;
            }
        }

        /// <summary>
        /// Updates the given AnchorConnectionPoint object the given property name and value. 
        /// </summary>
        /// <param name="SourceConnectionPoint">The source connection point to use in the update pass by reference.</param>
        /// <param name="PropertyName">Name of the property.</param>
        /// <param name="Value">The value of the element to be updated.</param>
        private void UpdateTELDATORAnchorConnectionPoint(ref AnchorConnectionPoint SourceConnectionPoint, string PropertyName, object Value)
        {
            switch (PropertyName)
            {
                case "ModelType":
                    SourceConnectionPoint.ModelType = Value.ToString();
                    break;
                case "ConnectionPointID":
                    SourceConnectionPoint.ConnectionPointID = Value.ToString();
                    break;
            }
        }
        #endregion

        #region "Private Routines"

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(AEDMLElement OldElement, AEDMLElement NewElement)
        {
            // Walks every root in SourceElements and every nested slot it knows. Each occurrence
            // of OldElement (matched with ==) is replaced by NewElement, and ElementTypeChanged is
            // raised once per occurrence. An element referenced from two slots raises the event
            // twice; if nothing matches, nothing is raised.
            for (int i = 0; i < SourceElements.Count; i++) {

                if (SourceElements[i] == OldElement) {
                    // Index assignment raises ListChanged with ItemChanged, which
                    // oSourceProperties_ListChanged ignores. No relayout happens halfway through
                    // the walk; the menu handlers relayout once the walk is done.
                    SourceElements[i] = NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }

                // The switch reads SourceElements[i] after the possible replacement, so the walk
                // goes into NewElement's children rather than the old ones. Roots of a kind
                // without a branch here, such as Point or FormulaVariable, are not searched.
                switch (SourceElements[i].TELDATORElementType)
                {
                    case TELDATORElementTypes.Model:
                        UpdateSourceElements((AModel)SourceElements[i], OldElement, NewElement);
                        break;
                    case TELDATORElementTypes.Property:
                        UpdateSourceElements((AProperty)SourceElements[i], OldElement, NewElement);
                        break;
                    case TELDATORElementTypes.Value:
                        UpdateSourceElements((AValue)SourceElements[i], OldElement, NewElement);
                        break;
                    case TELDATORElementTypes.Mutator:
                        UpdateSourceElements((AMutator)SourceElements[i], OldElement, NewElement);
                        break;
                    case TELDATORElementTypes.Component:
                        UpdateSourceElements((AComponent)SourceElements[i], OldElement, NewElement);
                        break;
                    case TELDATORElementTypes.ConnectionPoint:
                        UpdateSourceElements((AConnectionPoint)SourceElements[i], OldElement, NewElement);
                        break;
                }
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceModel">The source model.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(AModel SourceModel, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            switch (SourceModel.Type)
            {
                case ModelTypes.SimpleModel:
                    UpdateSourceElements((SimpleModel)SourceModel, OldElement, NewElement);
                    break;
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceModel">The source model.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(SimpleModel SourceModel, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            for (int i = 0; i < SourceModel.Properties.Count; i++) {

                // The slot is replaced before recursing, so the walk continues into the new
                // element. The cast requires NewElement to be an AProperty; any other kind throws
                // InvalidCastException.
                if (SourceModel.Properties[i] == OldElement) {
                    SourceModel.Properties[i] = (AProperty)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }

                UpdateSourceElements(SourceModel.Properties[i], OldElement, NewElement);
            }

            for (int j = 0; j < SourceModel.Components.Count; j++) {

                if (SourceModel.Components[j] == OldElement) {
                    SourceModel.Components[j] = (AComponent)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }

                UpdateSourceElements(SourceModel.Components[j], OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceProperty">The source property.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(AProperty SourceProperty, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            // Generic properties hold no nested elements, so they end the walk.
            switch (SourceProperty.Type)
            {
                case PropertyTypes.StandardProperty:
                    UpdateSourceElements((StandardProperty)SourceProperty, OldElement, NewElement);
                    break;
                case PropertyTypes.CustomProperty:
                    UpdateSourceElements((CustomProperty)SourceProperty, OldElement, NewElement);
                    break;
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceProperty">The source property.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(StandardProperty SourceProperty, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            // Null slots are skipped before comparing, so an unset default value is neither
            // matched nor walked.
            if (SourceProperty.DefaultValue.IsNotNull())
            {
                if (SourceProperty.DefaultValue == OldElement)
                {
                    SourceProperty.DefaultValue = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceProperty.DefaultValue, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceProperty">The source property.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(CustomProperty SourceProperty, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            if (SourceProperty.GetValue.IsNotNull())
            {
                if (SourceProperty.GetValue == OldElement)
                {
                    SourceProperty.GetValue = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceProperty.GetValue, OldElement, NewElement);
            }

            if (SourceProperty.SetMutator.IsNotNull())
            {
                if (SourceProperty.SetMutator == OldElement)
                {
                    SourceProperty.SetMutator = (AMutator)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceProperty.SetMutator, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceValue">The source value.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(AValue SourceValue, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            // Only PropertyBinding and Formula values hold nested elements. Static, Set and
            // NewInstance values end the walk.
            switch (SourceValue.Type)
            {
                case ValueTypes.PropertyBinding:
                    UpdateSourceElements((PropertyBindingValue)SourceValue, OldElement, NewElement);
                    break;
                case ValueTypes.Formula:
                    UpdateSourceElements((FormulaValue)SourceValue, OldElement, NewElement);
                    break;
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceValue">The source value.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(PropertyBindingValue SourceValue, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            if (SourceValue.TargetProperty.IsNotNull())
            {
                if (SourceValue.TargetProperty == OldElement)
                {
                    SourceValue.TargetProperty = (AProperty)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceValue.TargetProperty, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceValue">The source value.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(FormulaValue SourceValue, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            // Variables are replaced in place by index, so list order and count stay the same.
            for (int i = 0; i < SourceValue.Variables.Count; i++) {

                if (SourceValue.Variables[i] == OldElement) {
                    SourceValue.Variables[i] = (AFormulaVariable)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }

                UpdateSourceElements(SourceValue.Variables[i], OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceMutator">The source mutator.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(AMutator SourceMutator, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            switch (SourceMutator.Type)
            {
                case MutatorTypes.PropertyMutator:
                    UpdateSourceElements((PropertyMutator)SourceMutator, OldElement, NewElement);
                    break;
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceMutator">The source mutator.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(PropertyMutator SourceMutator, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            if (SourceMutator.TargetProperty.IsNotNull())
            {
                if (SourceMutator.TargetProperty == OldElement)
                {
                    // This slot holds a PropertyBindingValue, so the replacement must be one too.
                    // Converting a property mutator's target into any other value type makes this
                    // cast throw InvalidCastException.
                    SourceMutator.TargetProperty = (PropertyBindingValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceMutator.TargetProperty, OldElement, NewElement);
            }

            if (SourceMutator.MutationValue.IsNotNull())
            {
                if (SourceMutator.MutationValue == OldElement)
                {
                    SourceMutator.MutationValue = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceMutator.MutationValue, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceVariable">The source variable.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(AFormulaVariable SourceVariable, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            switch (SourceVariable.Type)
            {
                case FormulaVariableTypes.StandardFormulaVariable:
                    UpdateSourceElements((StandardFormulaVariable)SourceVariable, OldElement, NewElement);
                    break;
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceVariable">The source variable.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(StandardFormulaVariable SourceVariable, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            if (SourceVariable.Value.IsNotNull())
            {
                if (SourceVariable.Value == OldElement)
                {
                    SourceVariable.Value = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceVariable.Value, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceComponent">The source component.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(AComponent SourceComponent, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            switch (SourceComponent.Type)
            {
                case ComponentTypes.LineComponent:
                    UpdateSourceElements((ALineComponent)SourceComponent, OldElement, NewElement);
                    break;
                case ComponentTypes.RadiusComponent:
                    UpdateSourceElements((ARadiusComponent)SourceComponent, OldElement, NewElement);
                    break;
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceLineComponent">The source line component.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(ALineComponent SourceLineComponent, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            switch (SourceLineComponent.LineComponentType)
            {
                case LineComponentTypes.StartPointEndPoint:
                    UpdateSourceElements((StartPointEndPointLineComponent)SourceLineComponent, OldElement, NewElement);
                    break;
                case LineComponentTypes.StartPointLengthAngle:
                    UpdateSourceElements((StartPointLengthAngleLineComponent)SourceLineComponent, OldElement, NewElement);
                    break;
                case LineComponentTypes.LastPoint:
                    UpdateSourceElements((LastPointLengthAngleLineComponent)SourceLineComponent, OldElement, NewElement);
                    break;
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceLineComponent">The source line component.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(StartPointEndPointLineComponent SourceLineComponent, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            if (SourceLineComponent.StartPoint.IsNotNull())
            {
                if (SourceLineComponent.StartPoint == OldElement)
                {
                    SourceLineComponent.StartPoint = (TwoDimensionalPoint)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceLineComponent.StartPoint, OldElement, NewElement);
            }

            if (SourceLineComponent.EndPoint.IsNotNull())
            {
                if (SourceLineComponent.EndPoint == OldElement)
                {
                    SourceLineComponent.EndPoint = (TwoDimensionalPoint)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceLineComponent.EndPoint, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceLineComponent">The source line component.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(StartPointLengthAngleLineComponent SourceLineComponent, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            if (SourceLineComponent.StartPoint.IsNotNull())
            {
                if (SourceLineComponent.StartPoint == OldElement)
                {
                    SourceLineComponent.StartPoint = (TwoDimensionalPoint)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceLineComponent.StartPoint, OldElement, NewElement);
            }

            if (SourceLineComponent.Angle.IsNotNull())
            {
                if (SourceLineComponent.Angle == OldElement)
                {
                    SourceLineComponent.Angle = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceLineComponent.Angle, OldElement, NewElement);
            }

            if (SourceLineComponent.Length.IsNotNull())
            {
                if (SourceLineComponent.Length == OldElement)
                {
                    SourceLineComponent.Length = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceLineComponent.Length, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceLineComponent">The source line component.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(LastPointLengthAngleLineComponent SourceLineComponent, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            if (SourceLineComponent.Angle.IsNotNull())
            {
                if (SourceLineComponent.Angle == OldElement)
                {
                    SourceLineComponent.Angle = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceLineComponent.Angle, OldElement, NewElement);
            }

            if (SourceLineComponent.Length.IsNotNull())
            {
                if (SourceLineComponent.Length == OldElement)
                {
                    SourceLineComponent.Length = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceLineComponent.Length, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceRadiusComponent">The source radius component.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(ARadiusComponent SourceRadiusComponent, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            switch (SourceRadiusComponent.RadiusComponentType)
            {
                case RadiusComponentTypes.CenterPointRadiusStartEndRadiusComponent:
                    UpdateSourceElements((CenterPointRadiusStartEndRadiusComponentRadiusComponent)SourceRadiusComponent, OldElement, NewElement);
                    break;
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceRadiusComponent">The source radius component.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(CenterPointRadiusStartEndRadiusComponentRadiusComponent SourceRadiusComponent, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            if (SourceRadiusComponent.CenterPoint.IsNotNull())
            {
                if (SourceRadiusComponent.CenterPoint == OldElement)
                {
                    SourceRadiusComponent.CenterPoint = (TwoDimensionalPoint)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceRadiusComponent.CenterPoint, OldElement, NewElement);
            }

            if (SourceRadiusComponent.Radius.IsNotNull())
            {
                if (SourceRadiusComponent.Radius == OldElement)
                {
                    SourceRadiusComponent.Radius = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceRadiusComponent.Radius, OldElement, NewElement);
            }

            if (SourceRadiusComponent.StartAngle.IsNotNull())
            {
                if (SourceRadiusComponent.StartAngle == OldElement)
                {
                    SourceRadiusComponent.StartAngle = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceRadiusComponent.StartAngle, OldElement, NewElement);
            }

            if (SourceRadiusComponent.EndAngle.IsNotNull())
            {
                if (SourceRadiusComponent.EndAngle == OldElement)
                {
                    SourceRadiusComponent.EndAngle = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceRadiusComponent.EndAngle, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourcePoint">The source point.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(TwoDimensionalPoint SourcePoint, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            // Both coordinates are checked independently; one null coordinate does not stop the
            // other from being searched.
            if (SourcePoint.X.IsNotNull())
            {
                if (SourcePoint.X == OldElement)
                {
                    SourcePoint.X = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourcePoint.X, OldElement, NewElement);
            }

            if (SourcePoint.Y.IsNotNull())
            {
                if (SourcePoint.Y == OldElement)
                {
                    SourcePoint.Y = (AValue)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourcePoint.Y, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Updates the source elements when a selected item has changed types, prompting a change the same item inside and
        /// referenced item.
        /// </summary>
        /// <param name="SourceConnectionPoint">The source connection point.</param>
        /// <param name="OldElement">The old element.</param>
        /// <param name="NewElement">The new element.</param>
        private void UpdateSourceElements(AConnectionPoint SourceConnectionPoint, AEDMLElement OldElement, AEDMLElement NewElement)
        {
            // A connection point has one nested slot, Point, for every connection point type.
            if (SourceConnectionPoint.Point.IsNotNull())
            {
                if (SourceConnectionPoint.Point == OldElement)
                {
                    SourceConnectionPoint.Point = (TwoDimensionalPoint)NewElement;
                    OnElementTypeChanged(OldElement, NewElement);
                }
                UpdateSourceElements(SourceConnectionPoint.Point, OldElement, NewElement);
            }
        }

        /// <summary>
        /// Generates the entry group.
        /// </summary>
        /// <param name="SourceElement">The source element.</param>
        /// <param name="NewID">The new ID.</param>
        /// <returns></returns>
        private EntryFieldGroupControl GenerateEntryGroup(AEDMLElement SourceElement, string NewID)
        {
            EntryFieldGroupControl RetVal = new EntryFieldGroupControl();
           
            // Builds one group for SourceElement and, recursively, a nested group for each child
            // element. Optional children (default value, get value, set mutator, connection point
            // location) are only visited when set.
            RetVal.ID = NewID;
            
            switch(SourceElement.TELDATORElementType) {
                case TELDATORElementTypes.Property:
                    // The first argument is the field ID. EntryGroup_EntryFieldValidated passes it
                    // to UpdateTELDATORElement as the property name. It must equal a case label in the
                    // UpdateTELDATOR routines ("ID", "ValueType", "FieldName" and so on) for an edit
                    // to reach the element.
                    RetVal.EntryFields.Add(new EntryFieldControl("ID", ((AProperty)SourceElement).ID, ComboBoxStyle.Simple, "", ""));
                    RetVal.EntryFields.Add(new EntryFieldControl("ValueType", ((AProperty)SourceElement).ValueType, ComboBoxStyle.DropDown, "", "", CoreRoutines.GetAllStandardTypeNames()));

                    switch (((AProperty)SourceElement).Type) {
                        case PropertyTypes.StandardProperty:
                            RetVal.EntryFields.Add(new EntryFieldControl("FieldName", ((StandardProperty)SourceElement).FieldName, ComboBoxStyle.Simple, "", ""));
                            
                            if (((StandardProperty)SourceElement).DefaultValue.IsNotNull()) {
                                RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StandardProperty)SourceElement).DefaultValue, "Default Value"));
                            }

                            break;
                        case PropertyTypes.CustomProperty:

                            if (((CustomProperty)SourceElement).GetValue.IsNotNull()) {
                                RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((CustomProperty)SourceElement).GetValue, "Get Value"));
                            }

                            if (((CustomProperty)SourceElement).SetMutator.IsNotNull()) {
                                RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((CustomProperty)SourceElement).SetMutator, "Set Value"));
                            }

                            break;
                    }
                    break;
                case TELDATORElementTypes.Value:
                    switch (((AValue)SourceElement).Type) {
                        case ValueTypes.StaticValue:
                            // Static values suggest four named angles. The two strings name the
                            // KeyValuePair members Key and Value. Worked values: Right 0, Up π/2 ≈
                            // 1.5708, Left π ≈ 3.1416, Down π + π/2 ≈ 4.7124.
                            RetVal.EntryFields.Add(new EntryFieldControl("Value", ((StaticValue)SourceElement).Value, ComboBoxStyle.DropDown, "Key", "Value", new KeyValuePair<string, double>("Right Vector", 0), new KeyValuePair<string, double>("Up Vector", (Math.PI / 2)), new KeyValuePair<string, double>("Left Vector", Math.PI), new KeyValuePair<string, double>("Down Vector", (Math.PI + (Math.PI / 2)))));
                            RetVal.EntryFields.Add(new EntryFieldControl("ValueType", ((StaticValue)SourceElement).ValueType, ComboBoxStyle.DropDown, "", "", CoreRoutines.GetAllStandardTypeNames()));
                            break;
                        case ValueTypes.PropertyBinding:
                            // ComboBoxStyle.DropDown still accepts typed text, so "[CURRENT]" is
                            // only a suggestion. Fields that use Simple take plain text only.
                            RetVal.EntryFields.Add(new EntryFieldControl("TargetElement", ((PropertyBindingValue)SourceElement).TargetElement, ComboBoxStyle.DropDown, "", "", "[CURRENT]"));
                            RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((PropertyBindingValue)SourceElement).TargetProperty, "Target Property"));
                            break;
                        case ValueTypes.NewInstance:
                            RetVal.EntryFields.Add(new EntryFieldControl("ValueType", ((NewInstanceValue)SourceElement).ValueType, ComboBoxStyle.DropDown, "", "", CoreRoutines.GetAllStandardTypeNames()));
                            break;
                        case ValueTypes.SetValue:
                            RetVal.EntryFields.Add(new EntryFieldControl("ValueType", ((SetValue)SourceElement).ValueType, ComboBoxStyle.DropDown, "", "", CoreRoutines.GetAllStandardTypeNames()));
                            break;
                        case ValueTypes.Formula:
                            RetVal.EntryFields.Add(new EntryFieldControl("Formula", ((FormulaValue)SourceElement).Formula, ComboBoxStyle.Simple, "", ""));
                            RetVal.EntryFields.Add(new EntryFieldControl("ValueType", ((FormulaValue)SourceElement).ValueType, ComboBoxStyle.DropDown, "", "", CoreRoutines.GetAllStandardTypeNames()));

                            // The foreach casts every variable to StandardFormulaVariable, the
                            // only formula variable type handled anywhere in this control. Any
                            // other runtime type throws InvalidCastException.
                            foreach (StandardFormulaVariable oVariable in ((FormulaValue)SourceElement).Variables) {
                                RetVal.EntryFieldGroups.Add(GenerateEntryGroup(oVariable, "Variable"));
                            }

                            break;
                    }
                    break;
                case TELDATORElementTypes.Mutator:

                    switch (((AMutator)SourceElement).Type) {
                        case MutatorTypes.PropertyMutator:
                            RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((PropertyMutator)SourceElement).TargetProperty, "Target Property"));
                            RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((PropertyMutator)SourceElement).MutationValue, "Value"));
                            break;
                    }

                    break;
                case TELDATORElementTypes.Component:
                    RetVal.EntryFields.Add(new EntryFieldControl("ID", ((AComponent)SourceElement).ID, ComboBoxStyle.Simple, "", ""));

                    switch (((AComponent)SourceElement).Type) {
                        case ComponentTypes.LineComponent:

                            switch (((ALineComponent)SourceElement).LineComponentType) {
                                case LineComponentTypes.StartPointEndPoint:
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StartPointEndPointLineComponent)SourceElement).StartPoint, "Start Point"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StartPointEndPointLineComponent)SourceElement).EndPoint, "End Point"));
                                    break;
                                case LineComponentTypes.StartPointLengthAngle:
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StartPointLengthAngleLineComponent)SourceElement).StartPoint, "Start Point"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StartPointLengthAngleLineComponent)SourceElement).Length, "Length"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StartPointLengthAngleLineComponent)SourceElement).Angle, "Angle"));
                                    break;
                                case LineComponentTypes.LastPoint:
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((LastPointLengthAngleLineComponent)SourceElement).Length, "Length"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((LastPointLengthAngleLineComponent)SourceElement).Angle, "Angle"));
                                    break;
                            }

                            break;
                        case ComponentTypes.RadiusComponent:

                            switch (((ARadiusComponent)SourceElement).RadiusComponentType) {
                                case RadiusComponentTypes.CenterPointRadiusStartEndRadiusComponent:

                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((CenterPointRadiusStartEndRadiusComponentRadiusComponent)SourceElement).CenterPoint, "Center Point"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((CenterPointRadiusStartEndRadiusComponentRadiusComponent)SourceElement).Radius, "Radius"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((CenterPointRadiusStartEndRadiusComponentRadiusComponent)SourceElement).StartAngle, "Start Angle"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((CenterPointRadiusStartEndRadiusComponentRadiusComponent)SourceElement).EndAngle, "End Angle"));

                                    break;
                                case RadiusComponentTypes.LastPointRadiusStartAngleEndAngleRadiusComponent:
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((LastPointRadiusStartAngleEndAngleRadiusComponent)SourceElement).Radius, "Radius"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((LastPointRadiusStartAngleEndAngleRadiusComponent)SourceElement).StartAngle, "Start Angle"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((LastPointRadiusStartAngleEndAngleRadiusComponent)SourceElement).EndAngle, "End Angle"));
                                    break;
                                case RadiusComponentTypes.LastPointRadiusEndPointRadiusComponent:
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((LastPointRadiusEndPointRadiusComponent)SourceElement).Radius, "Radius"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((LastPointRadiusEndPointRadiusComponent)SourceElement).EndPoint, "End Point"));
                                    break;
                                case RadiusComponentTypes.StartPointRadiusEndPointRadiusComponent:
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StartPointRadiusEndPointRadiusComponent)SourceElement).StartPoint, "Start Point"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StartPointRadiusEndPointRadiusComponent)SourceElement).Radius, "Radius"));
                                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StartPointRadiusEndPointRadiusComponent)SourceElement).EndPoint, "End Point"));
                                    break;
                            }

                            break;
                    }
                    break;
                case TELDATORElementTypes.Point:
                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((TwoDimensionalPoint)SourceElement).X, "X"));
                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((TwoDimensionalPoint)SourceElement).Y, "Y"));
                    break;
                case TELDATORElementTypes.ConnectionPoint:
                    RetVal.EntryFields.Add(new EntryFieldControl("ID", ((AConnectionPoint)SourceElement).ID, ComboBoxStyle.Simple, "", ""));
                    
                    switch(((AConnectionPoint)SourceElement).Type) {
                        case ConnectionPointTypes.AnchorConnectionPoint:
                            RetVal.EntryFields.Add(new EntryFieldControl("ModelType", ((AnchorConnectionPoint)SourceElement).ModelType, ComboBoxStyle.Simple, "", ""));
                            RetVal.EntryFields.Add(new EntryFieldControl("ConnectionPointID", ((AnchorConnectionPoint)SourceElement).ConnectionPointID, ComboBoxStyle.Simple, "", ""));
                            break;
                    }

                    if (((AConnectionPoint)SourceElement).Point.IsNotNull()) {
                        RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((AConnectionPoint)SourceElement).Point, "Location"));
                    }
                    break;
                case TELDATORElementTypes.FormulaVariable:
                    RetVal.EntryFields.Add(new EntryFieldControl("ID", ((StandardFormulaVariable)SourceElement).ID, ComboBoxStyle.Simple, "", ""));
                    RetVal.EntryFieldGroups.Add(GenerateEntryGroup(((StandardFormulaVariable)SourceElement).Value, "Variable Value"));
                    break;
            }

            // Every group is registered with its own element, nested groups included. Validating a
            // field in a nested group therefore updates that child, for example a default value,
            // not the top element. Each group is a new object, so Add cannot collide. The handler
            // is attached after the children are built, and each group handles only its own
            // fields.
            oEntryGroupToTELDATORBinding.Add(RetVal, SourceElement);
            RetVal.EntryFieldValidated += new EventHandler<EntryFieldValueChangedEventArgs>(EntryGroup_EntryFieldValidated);
            return RetVal;
        }
        #endregion

        #region "Routines"

        /// <summary>
        /// Called when the selected molecule element changes.
        /// </summary>
        protected virtual void OnSelectedMoleculeElementChanged()
        {
            // Options and dropdown values are rebuilt from scratch on every selection change, so
            // nothing carries over from the previous selection.
            oMoleculeRenderControl.AvailableDropDownValues.Clear();
            
            oMoleculeRenderControl.MenuOptions.Clear();
            // Entry starts disabled and is switched to free entry only when the selection includes
            // a label.
            oMoleculeRenderControl.ValueEntryMethod = MoleculeRenderControl.ValueEntryMethods.None;
            MoleculeRenderControl.SelectionDetails oSelectionDetails = oMoleculeRenderControl.GetSelectionDetails();

            if (oSelectionDetails.IsLabelSelected)
            {
                oMoleculeRenderControl.ValueEntryMethod = MoleculeRenderControl.ValueEntryMethods.FreeEntry;
            }

            AEDMLElement oSelectedElement;

            if (oSelectionDetails.IsAtomSelected)
            {
                // Type-changing and Add Variable menus are built only for a single selected atom
                // that is present in oMoleculeToTELDATORBinding. A multiple selection still gets edit
                // groups below, but no menu options.
                if (!oSelectionDetails.MultipleElementsSelected)
                {
                    if (oMoleculeToTELDATORBinding.ContainsKey(oMoleculeRenderControl.SelectedAtoms[0]))
                    {
                        oSelectedElement = oMoleculeToTELDATORBinding[oMoleculeRenderControl.SelectedAtoms[0]];
                        ToolStripMenuItem ChangeTypeMenuItem = new ToolStripMenuItem("Change Type");
                        Type Enum = null;
                        ChangeTypeMenuItem.DropDownItemClicked += new ToolStripItemClickedEventHandler(ChangeTypeMenuItem_DropDownItemClicked);
                        // Only properties, values, mutators and components can change type. For
                        // any other kind Enum stays null and the Change Type item is never added,
                        // although its click handler has already been attached.
                        switch (oSelectedElement.TELDATORElementType)
                        {
                            case TELDATORElementTypes.Property:
                                Enum = typeof(PropertyTypes);
                                break;
                            case TELDATORElementTypes.Value:
                                Enum = typeof(ValueTypes);
                                break;
                            case TELDATORElementTypes.Mutator:
                                Enum = typeof(MutatorTypes);
                                break;
                            case TELDATORElementTypes.Component:
                                Enum = typeof(ComponentTypes);
                                break;

                        }


                        if (Enum.IsNotNull())
                        {
                            oMoleculeRenderControl.MenuOptions.Add(ChangeTypeMenuItem);
                            TELDATORTypeToolStripMenuItem SubMenuItem;

                            bool Enabled = true;
                            AtomMoleculeElement Parent = oMoleculeRenderControl.SelectedAtoms[0].GetParentBondedAtom();
                            AEDMLElement TargetElement;
                            // EnumHelper.ToList yields each enum value with its display string,
                            // and the filter below matches on those strings. Renaming a display
                            // string such as "Set Value" takes that type out of its rule, and it
                            // is then always enabled.
                            foreach (KeyValuePair<Enum, string> TypeItem in EnumHelper.ToList(Enum, true))
                            {
                                Enabled = true;

                                switch (TypeItem.Value) {
                                    // Standard and Custom properties are offered only when the
                                    // atom has no parent bonded atom, that is, for a property
                                    // shown as a root. A nested property can only become a Generic
                                    // Property. The Generic case below is the exact reverse.
                                    case "Standard Property":
                                    case "Custom Property":
                                        Enabled = false;

                                        if (oMoleculeRenderControl.SelectedAtoms[0].GetParentBondedAtom().IsNotNull()) {
                                            break;
                                        }
                                        else {
                                            Enabled = true;
                                            break;
                                        }

                                    case "Generic Property":

                                        Enabled = false;

                                        if (oMoleculeRenderControl.SelectedAtoms[0].GetParentBondedAtom().IsNull())
                                        {
                                            break;
                                        }
                                        else
                                        {
                                            Enabled = true;
                                            break;
                                        }

                                    // Set Value is offered only when some ancestor atom is bound
                                    // to a mutator. TryGetValue leaves TargetElement null for an
                                    // ancestor missing from the map, so that ancestor is skipped
                                    // and the climb goes on to its parent.
                                    case "Set Value":
                                        
                                        Enabled = false;
                                        Parent = oMoleculeRenderControl.SelectedAtoms[0].GetParentBondedAtom();

                                        while (Parent.IsNotNull())
                                        {
                                            oMoleculeToTELDATORBinding.TryGetValue(Parent, out TargetElement);
                                            if (TargetElement.IsNotNull() && TargetElement.TELDATORElementType == TELDATORElementTypes.Mutator)
                                            {
                                                Enabled = true;
                                                break;
                                            }
                                            Parent = Parent.GetParentBondedAtom();
                                        }

                                        break;

                                }

                                if (Enabled)
                                {
                                    // Each item carries the element and the target enum value, so
                                    // the click handler does not need to look up the selection
                                    // again.
                                    SubMenuItem = new TELDATORTypeToolStripMenuItem(TypeItem.Value);
                                    SubMenuItem.TELDATORElement = oSelectedElement;
                                    SubMenuItem.TypeValue = TypeItem.Key;
                                    ChangeTypeMenuItem.DropDownItems.Add(SubMenuItem);
                                }
                            }

                        }
                        if (oSelectedElement.TELDATORElementType == TELDATORElementTypes.Value && ((AValue)oSelectedElement).Type == ValueTypes.Formula)
                        {
                            ToolStripMenuItem ChangeLineTypeMenuItem = new ToolStripMenuItem("Add Variable");
                            ChangeLineTypeMenuItem.Click += new EventHandler(AddVariableMenuItem_Click);
                            oMoleculeRenderControl.MenuOptions.Add(ChangeLineTypeMenuItem);
                        }

                        // The line and radius menus list every value of the subtype enum without
                        // filtering, including the component's current subtype.
                        if (oSelectedElement.TELDATORElementType == TELDATORElementTypes.Component)
                        {
                            switch (((AComponent)oSelectedElement).Type)
                            {
                                case ComponentTypes.LineComponent:
                                    ToolStripMenuItem ChangeLineTypeMenuItem = new ToolStripMenuItem("Change Line Type");
                                    ChangeLineTypeMenuItem.DropDownItemClicked += new ToolStripItemClickedEventHandler(oChangeLineTypeMenuItem_DropDownItemClicked);
                                    oMoleculeRenderControl.MenuOptions.Add(ChangeLineTypeMenuItem);
                                    foreach (KeyValuePair<Enum, string> TypeItem in EnumHelper.ToList(typeof(LineComponentTypes), true))
                                    {
                                        TELDATORTypeToolStripMenuItem SubMenuItem = new TELDATORTypeToolStripMenuItem(TypeItem.Value);
                                        SubMenuItem.TELDATORElement = oSelectedElement;
                                        SubMenuItem.TypeValue = TypeItem.Key;
                                        ChangeLineTypeMenuItem.DropDownItems.Add(SubMenuItem);
                                    }

                                    break;

                                case ComponentTypes.RadiusComponent:
                                    ToolStripMenuItem ChangeRadiusTypeMenuItem = new ToolStripMenuItem("Change Radius Type");
                                    ChangeRadiusTypeMenuItem.DropDownItemClicked += new ToolStripItemClickedEventHandler(oChangeRadiusTypeMenuItem_DropDownItemClicked);
                                    oMoleculeRenderControl.MenuOptions.Add(ChangeRadiusTypeMenuItem);
                                    foreach (KeyValuePair<Enum, string> TypeItem in EnumHelper.ToList(typeof(RadiusComponentTypes), true))
                                    {
                                        TELDATORTypeToolStripMenuItem SubMenuItem = new TELDATORTypeToolStripMenuItem(TypeItem.Value);
                                        SubMenuItem.TELDATORElement = oSelectedElement;
                                        SubMenuItem.TypeValue = TypeItem.Key;
                                        ChangeRadiusTypeMenuItem.DropDownItems.Add(SubMenuItem);
                                    }

                                    break;

                            }
                        }
                    }
                }
            }

            // The panel gets one "Selected Item" group per selected atom found in the binding map.
            // Unbound atoms add nothing. Several selected atoms give several groups, and the last
            // one built ends up focused.
            oEntryFieldTest.EntryFieldGroups.Clear();
            AEDMLElement SelectedElement;
            EntryFieldGroupControl EditFields;

            foreach (AtomMoleculeElement oAtom in oMoleculeRenderControl.SelectedAtoms)
            {
                oMoleculeToTELDATORBinding.TryGetValue(oAtom, out SelectedElement);
                
                if (SelectedElement.IsNotNull())
                {
                    // GenerateEntryGroup adds every group it builds, nested ones included, to
                    // oEntryGroupToTELDATORBinding. This method does not remove entries from earlier
                    // selections.
                    EditFields = GenerateEntryGroup(SelectedElement, "Selected Item");
                    
                    if (EditFields.IsNotNull()) {
                        oEntryFieldTest.EntryFieldGroups.Add(EditFields);
                        EditFields.Focus();
                    }
                }
            }
        }
        #endregion

        #region "Event Handlers"

        /// <summary>
        /// Handles the TEXTCHANGED event of the Label control.
        /// </summary>
        /// <param name="sender">Source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void Label_TextChanged(object sender, EventArgs e)
        {
            LabelElement oLabel = (LabelElement)sender;
            // The label hangs off an electron of the atom whose element it edits. That parent
            // bonded atom is the key into oMoleculeToTELDATORBinding. Labels whose atom is not in the
            // map are ignored.
            AtomMoleculeElement SourceAtom = oLabel.GetParentBondedAtom();
            if (SourceAtom.IsNotNull())
            {
                if (oMoleculeToTELDATORBinding.ContainsKey(SourceAtom))
                {
                    AEDMLElement SourceElement = oMoleculeToTELDATORBinding[SourceAtom];
                    // When the label has a Value it is sent instead of its Text.
                    if (oLabel.Value.IsNotNull())
                    {
                        // In-place field updates on the bound element take effect. A replacement
                        // object returned through the ref argument is not stored anywhere by this
                        // handler.
                        UpdateTELDATORElement(ref SourceElement, oLabel.Name, oLabel.Value);
                    }
                    else
                    {
                        UpdateTELDATORElement(ref SourceElement, oLabel.Name, oLabel.Text);
                    }
                }
            }
        }


        /// <summary>
        /// Handles the ListChanged event of the SourceProperties control.
        /// </summary>
        /// <param name="sender">Source of the event.</param>
        /// <param name="e">The <see cref="System.ComponentModel.ListChangedEventArgs"/> instance containing the event data.</param>
        private void oSourceProperties_ListChanged(object sender, ListChangedEventArgs e)
        {
            // Only additions and deletions trigger a relayout. Index assignment on a BindingList
            // raises ItemChanged and Clear raises Reset, and neither is handled here. After those,
            // the diagram only catches up when something else calls UpdateMoleculeLayout.
            switch (e.ListChangedType)
            {
                case ListChangedType.ItemAdded:
                case ListChangedType.ItemDeleted:
                    UpdateMoleculeLayout();
                    break;
            }
        }

     
        /// <summary>
        /// Handles the ElectronPropertyChanged event of the Atom control.
        /// </summary>
        /// <param name="sender">Source of the event.</param>
        /// <param name="e">The <see cref="ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements.AtomMoleculeElement.ElectronPropertyChangedEventArgs"/> instance containing the event data.</param>
        private void Atom_ElectronPropertyChanged(object sender, AtomMoleculeElement.ElectronPropertyChangedEventArgs e)
        {
        }

        /// <summary>
        /// Handles the SelectionChanged event of the MoleculeRenderControl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void oMoleculeRenderControl_SelectionChanged(object sender, EventArgs e)
        {
            OnSelectedMoleculeElementChanged();
        }
        #endregion

        #region "Molecule MenuItem Handlers"

        /// <summary>
        /// Handles the DropDownItemClicked event of the ChangeTypeMenuItem control.
        /// </summary>
        /// <param name="sender">Source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.ToolStripItemClickedEventArgs"/> instance containing the event data.</param>
        private void ChangeTypeMenuItem_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {


            // Only TELDATORTypeToolStripMenuItem instances are added to this dropdown, so the cast
            // holds. A null TypeValue skips the conversion but still falls through to the
            // relayout.
            TELDATORTypeToolStripMenuItem SelectedMenuItem = (TELDATORTypeToolStripMenuItem)e.ClickedItem;
            if (SelectedMenuItem.TypeValue.IsNotNull())
            {
                AEDMLElement Result = null;

                // ConvertType returns a separate element. The original stays in the tree until
                // UpdateSourceElements swaps every reference to it.
                switch (SelectedMenuItem.TELDATORElement.TELDATORElementType)
                {
                    case TELDATORElementTypes.Property:
                        Result = ((AProperty)SelectedMenuItem.TELDATORElement).ConvertType((PropertyTypes)SelectedMenuItem.TypeValue);
                        break;
                    case TELDATORElementTypes.Value:
                        Result = ((AValue)SelectedMenuItem.TELDATORElement).ConvertType((ValueTypes)SelectedMenuItem.TypeValue);
                        break;
                    case TELDATORElementTypes.Mutator:
                        Result = ((AMutator)SelectedMenuItem.TELDATORElement).ConvertType((MutatorTypes)SelectedMenuItem.TypeValue);
                        break;
                    case TELDATORElementTypes.Component:
                        Result = ((AComponent)SelectedMenuItem.TELDATORElement).ConvertType((ComponentTypes)SelectedMenuItem.TypeValue);
                        break;
                }

                if (Result.IsNotNull())
                {
                    bChangingType = true;
                    foreach (AtomMoleculeElement SelectedAtom in oMoleculeRenderControl.SelectedAtoms)
                    {
                        UpdateSourceElements(SelectedMenuItem.TELDATORElement, Result);
                    }
                    bChangingType = false;
                }
            }

            // Atoms are generated from the elements, so the old atoms keep showing the replaced
            // element until the layout is rebuilt.
            UpdateMoleculeLayout();


            // The selected elements are copied out first, because the live collections are cleared
            // below. The rebuilt atoms are new objects, so reselection goes by ID. That ID comes
            // from the element's UniqueID, so a converted element is found again only if it
            // carries the same UniqueID as the one it replaced.
            List<APhysicalMoleculeElement> SelectedLayout = new List<APhysicalMoleculeElement>();
            foreach (APhysicalMoleculeElement oElement in oMoleculeRenderControl.SelectedElements)
            {
                SelectedLayout.Add(oElement);
            }

            // All four selection collections are cleared together so none of them keeps pointing
            // at an atom from the discarded layout.
            oMoleculeRenderControl.SelectedElements.Clear();
            oMoleculeRenderControl.SelectedAtoms.Clear();
            oMoleculeRenderControl.SelectedElectrons.Clear();
            oMoleculeRenderControl.SelectedLables.Clear();


            foreach (APhysicalMoleculeElement oElement in SelectedLayout)
            {
                oMoleculeRenderControl.SelectElement(oElement.ID);
            }

            // Menus and the edit panel are rebuilt for the restored selection. The earlier menu
            // items and entry groups still refer to the element that was just replaced.
            OnSelectedMoleculeElementChanged();
        }

        /// <summary>
        /// Handles the DropDownItemClicked event of the oChangeLineTypeMenuItem control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.ToolStripItemClickedEventArgs"/> instance containing the event data.</param>
        private void oChangeLineTypeMenuItem_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            TELDATORTypeToolStripMenuItem SelectedMenuItem = (TELDATORTypeToolStripMenuItem)e.ClickedItem;
            if (SelectedMenuItem.TypeValue.IsNotNull())
            {
                AEDMLElement Result = null;

                // The direct cast holds because the Change Line Type menu is only built for line
                // components.
                Result = ((ALineComponent)SelectedMenuItem.TELDATORElement).ConvertType((LineComponentTypes)SelectedMenuItem.TypeValue);

                if (Result.IsNotNull())
                {
                    bChangingType = true;
                    foreach (AtomMoleculeElement SelectedAtom in oMoleculeRenderControl.SelectedAtoms)
                    {
                        UpdateSourceElements(SelectedMenuItem.TELDATORElement, Result);
                    }
                    bChangingType = false;
                }
            }

            // The layout is rebuilt, but unlike the Change Type handler this one does not restore
            // the selection.
            UpdateMoleculeLayout();

        }

        /// <summary>
        /// Handles the DropDownItemClicked event of the oChangeRadiusTypeMenuItem control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.ToolStripItemClickedEventArgs"/> instance containing the event data.</param>
        private void oChangeRadiusTypeMenuItem_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            TELDATORTypeToolStripMenuItem SelectedMenuItem = (TELDATORTypeToolStripMenuItem)e.ClickedItem;
            if (SelectedMenuItem.TypeValue.IsNotNull())
            {
                AEDMLElement Result = null;

                Result = ((ARadiusComponent)SelectedMenuItem.TELDATORElement).ConvertType((RadiusComponentTypes)SelectedMenuItem.TypeValue);

                if (Result.IsNotNull())
                {
                    bChangingType = true;
                    foreach (AtomMoleculeElement SelectedAtom in oMoleculeRenderControl.SelectedAtoms)
                    {
                        UpdateSourceElements(SelectedMenuItem.TELDATORElement, Result);
                    }
                    bChangingType = false;
                }
            }

            UpdateMoleculeLayout();

        }

        /// <summary>
        /// Handles the Click event of the AddVariableMenuItem control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void AddVariableMenuItem_Click(object sender, EventArgs e)
        {

            foreach (AtomMoleculeElement SelectedAtom in oMoleculeRenderControl.SelectedAtoms)
            {
                FormulaValue SourceValue = null;
                AEDMLElement SelectedElement = null;

                // The match is by ID, not by key reference, and the first entry with the selected
                // atom's ID wins. Atom IDs come from element UniqueIDs.
                foreach (KeyValuePair<AMoleculeElement, AEDMLElement> PossibleElement in oMoleculeToTELDATORBinding)
                {
                    if (PossibleElement.Key.ID == SelectedAtom.ID)
                    {
                        SelectedElement = PossibleElement.Value;
                        break;
                    }
                }

                // Only Formula values receive a variable. Other selected atoms are skipped.
                if (SelectedElement.IsNotNull() && SelectedElement.TELDATORElementType == TELDATORElementTypes.Value && ((AValue)SelectedElement).Type == ValueTypes.Formula)
                {
                    SourceValue = (FormulaValue)SelectedElement;
                }

                if (SourceValue.IsNotNull())
                {
                    // The new variable's ID and its static value's fields are passed as empty
                    // strings, to be filled in through the labels or edit panel.
                    SourceValue.Variables.Add(new StandardFormulaVariable("", new StaticValue("", "")));
                }
            }

            // One relayout after all selected formulas have been extended.
            UpdateMoleculeLayout();
        }

        #endregion

        #region "Entry Group Handlers"

        /// <summary>
        /// Handles the EntryFieldTextChanged event of the EntryGroup control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ZALDETIA.TELDATORDesigner.Controls.GenericDEC.EntryFieldValueChangedEventArgs"/> instance containing the event data.</param>
        private void EntryGroup_EntryFieldTextChanged(object sender, EntryFieldValueChangedEventArgs e)
        {
            AEDMLElement SourceElement = oEntryGroupToTELDATORBinding[e.UpdatedField.ParentEntryFieldGroup];

            if (SourceElement.IsNotNull()) {
                UpdateTELDATORElement(ref SourceElement, e.UpdatedField.ID, e.UpdatedField.Text);
                UpdateMoleculeLayout();
            }
        }

        /// <summary>
        /// Handles the EntryFieldValidated event of the EntryGroup control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ZALDETIA.TELDATORDesigner.Controls.GenericDEC.EntryFieldValueChangedEventArgs"/> instance containing the event data.</param>
        private void EntryGroup_EntryFieldValidated(object sender, EntryFieldValueChangedEventArgs e)
        {
            // The indexer throws KeyNotFoundException for a group that was never registered. The
            // null check only covers a null element stored for a registered group.
            AEDMLElement SourceElement = oEntryGroupToTELDATORBinding[e.UpdatedField.ParentEntryFieldGroup];

            if (SourceElement.IsNotNull())
            {
                // Field Text always arrives as a string. No field built by GenerateEntryGroup has
                // the ID "Type", so the enum casts in the update routines are never reached from
                // here.
                UpdateTELDATORElement(ref SourceElement, e.UpdatedField.ID, e.UpdatedField.Text);
                // The diagram is regenerated so labels show the edited value. Every atom is
                // replaced in the process.
                UpdateMoleculeLayout();
            }
        }

        #endregion

        #region "Event Callers"

        /// <summary>
        /// Called when the element type changed.
        /// </summary>
        protected virtual void OnElementTypeChanged(AEDMLElement OldElement, AEDMLElement NewElement) {
            // The event field is null while nothing is subscribed, hence the check. The event is
            // raised from inside UpdateSourceElements, so handlers run before the rest of the tree
            // has been walked and can see other references to OldElement that have not been
            // replaced yet.
            if (ElementTypeChanged.IsNotNull()) {
                ElementTypeChanged(this, new ElementTypeChangedEventArgs(OldElement, NewElement));
            }
        }
        #endregion

        #region "Event Argument Classes"

        /// <summary>
        /// Carries the replaced and the replacing element. Both are fixed at construction and
        /// read-only afterwards.
        /// </summary>
        public class ElementTypeChangedEventArgs : EventArgs
        {
            private AEDMLElement oOldElement;
            private AEDMLElement oNewElement;

            /// <summary>
            /// Initializes a new instance of the ElementTypeChangedEventArgs class.
            /// </summary>
            /// <param name="NewOldElement">New old element.</param>
            /// <param name="NewNewElement">New new element.</param>
            public ElementTypeChangedEventArgs(AEDMLElement NewOldElement, AEDMLElement NewNewElement)
            {
                oOldElement = NewOldElement;
                oNewElement = NewNewElement;
            }

            /// <summary>
            /// Gets the old element.
            /// </summary>
            /// <value>The old element.</value>
            public AEDMLElement OldElement
            {
                get { return oOldElement; }
            }

            /// <summary>
            /// Gets the new element.
            /// </summary>
            /// <value>The new element.</value>
            public AEDMLElement NewElement
            {
                get { return oNewElement; }
            }
        }
        #endregion
    }
}

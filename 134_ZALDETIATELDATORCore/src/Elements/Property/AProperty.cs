using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using System.CodeDom;
using ZALDETIA.TELDATORCore.Elements.Value;

namespace ZALDETIA.TELDATORCore.Elements.Property
{
    /// <summary>
    /// The base class of all types of properties/utilities that the transforms can have.  Never instantiated directly.
    /// </summary>
    public abstract class AProperty : AEDMLElement
    {
        /// <summary>
        /// A delegate that returns the live value of the provided property ID.
        /// </summary>
        /// <param name="PropertyID">
        /// The ID of the property that the method should retrieve the live value of.
        /// </param>
        /// <returns>
        /// The live value of the provided property ID.
        /// </returns>
        public delegate string GetRequestedVirtualValueDelegate(string PropertyID);

        /// <summary>
        /// TELDATOR root node name for property document node.  Value: "Property"
        /// </summary>
        public const string TELDATORRootNodeName = "Property";

        /// <summary>
        /// The method used to retrieve the live value of this property.
        /// </summary>
        public GetRequestedVirtualValueDelegate GetRequestedVirtualValue;

        /// <summary>
        /// Initializes a new instance of a concrete AProperty from an TELDATOR element.
        /// </summary>
        /// <param name="SourceNode">
        /// The TELDATOR element that the new instance of the concrete AProperty should represent.
        /// </param>
        /// <returns>
        /// A new instance of the concrete AProperty from an TELDATOR element.
        /// </returns>
        public static AProperty GetFromTELDATOR(XmlElement SourceNode)
        {
            // Returns null when the node name is not "Property" or the "Type" attribute is absent.
            // A "Type" attribute with any other enum value, such as NotSpecified, also leaves this
            // null.
            AProperty TempProperty = null;
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                try
                {
                    XmlAttribute PropertyType = SourceNode.GetAttributeNode("Type");
                    if (PropertyType != null)
                    {
                        // Enum.Parse is case-sensitive here, and an unknown name throws. That
                        // exception is wrapped by the catch below.
                        PropertyTypes Type = (PropertyTypes)Enum.Parse(typeof(PropertyTypes), PropertyType.Value);
                        switch (Type)
                        {
                            case PropertyTypes.StandardProperty:
                                TempProperty = new StandardProperty();
                                // Each concrete loader is given the first child. That loader then
                                // calls back up to this "Property" node through ParentNode to read
                                // ID and ValueType.
                                TempProperty.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                            case PropertyTypes.CustomProperty:
                                TempProperty = new CustomProperty();
                                TempProperty.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                            case PropertyTypes.GenericProperty:
                                TempProperty = new GenericProperty();
                                TempProperty.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                        }
                    }
                }
                catch (Exception exc)
                {
                    // Every parse failure is reported under one generic message. The original
                    // exception is kept as the inner exception.
                    throw new Exception("Error occured while parsing XML document", exc);
                }
            }
            return TempProperty;
        }

        /// <summary>
        /// Starts as an empty string rather than null, so the Length checks in validation do not
        /// throw on a new instance.
        /// </summary>
        private string sID = "";

        private string sValueType = "";

        /// <summary>
        /// Initializes a new instance of the AProperty class with no initial property.
        /// </summary>
        public AProperty() { }

        /// <summary>
        /// Initializes a new instance of the AProperty class with the specified ID.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        public AProperty(string NewID)
            : this()
        {
            this.sID = NewID;
        }

        /// <summary>
        /// Initializes a new instance of the AProperty class with the specified ID, and value.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        /// <param name="NewValueType">
        /// The data type of the new property of type AProperty.
        /// </param>
        public AProperty(string NewID, string NewValueType)
            : this(NewID)
        {
            this.sValueType = NewValueType;
        }

        #region Properties
        /// <summary>
        /// Gets or sets the ID of the current property of type AProperty.
        /// </summary>
        public string ID 
        { 
            get { return sID; }
            set { sID = value; OnPropertyChanged("ID"); }
        }

        /// <summary>
        /// Gets or sets the data type of the current property of type AProperty.
        /// </summary>
        public string ValueType
        {
            get { return sValueType; }
            set { sValueType = value; OnPropertyChanged("ValueType"); }
        }

        /// <summary>
        /// Gets the live value of the current property of type AProperty.
        /// </summary>
        public string GetVirtualValue()
        {
            // With no delegate attached, this returns an empty string rather than null.
            if(GetRequestedVirtualValue!=null)
                return GetRequestedVirtualValue(this.ID);
            else
                return "";
        }

        /// <summary>
        /// Converts the target property of type AProperty to a standard property, a custom property or a generic property
        /// depending on what is passed in.
        /// </summary>
        /// <param name="NewType">
        /// The new type that the target property of the AProperty is going to convert to.
        /// </param>
        /// <returns>
        /// A new property of the chosen type built from the target property, or null if the type is not supported.
        /// </returns>
        public AProperty ConvertType(PropertyTypes NewType)
        {
            // UniqueID, ID and ValueType carry over to the new property. The get value and mutator
            // of a CustomProperty, and the default value of a StandardProperty, are all lost.
            AProperty TempProperty = null;
            switch (NewType)
            {
                case PropertyTypes.CustomProperty:
                    TempProperty = new CustomProperty();
                    TempProperty.UniqueID = this.UniqueID;
                    TempProperty.ID = this.ID;
                    TempProperty.ValueType = this.ValueType;
                    ((CustomProperty)TempProperty).GetValue = new Elements.Value.StaticValue("-1", TempProperty.ValueType);
                    ((CustomProperty)TempProperty).SetMutator = new Elements.Mutator.BlankMutator();
                    break;
                case PropertyTypes.StandardProperty:
                    TempProperty = new StandardProperty();
                    TempProperty.UniqueID = this.UniqueID;
                    TempProperty.ID = this.ID;
                    TempProperty.ValueType = this.ValueType;
                    ((StandardProperty)TempProperty).FieldName = "s" + this.ID;
                    ((StandardProperty)TempProperty).DefaultValue = new Elements.Value.StaticValue("-1", TempProperty.ValueType);
                    break;
                case PropertyTypes.GenericProperty:
                    TempProperty = new GenericProperty();
                    TempProperty.UniqueID = this.UniqueID;
                    TempProperty.ID = this.ID;
                    TempProperty.ValueType = this.ValueType;
                    break;
                // NotSpecified and any other value return null.
                default:
                    break;
            }
            return TempProperty;
        }

        /// <summary>
        /// Gets the Enum of the current type of the AProperty.
        /// </summary>
        public virtual PropertyTypes Type
        {
            get { return PropertyTypes.NotSpecified; }
        }
        #endregion

        /// <summary>
        /// Generates the CodeDom property member that represents the current AProperty property.
        /// </summary>
        /// <returns>
        /// The CodeDom property member that represents the current AProperty property.
        /// </returns>
        public virtual CodeMemberProperty GeneratePropertyMember()
        {
            // Returns null here. GenericProperty keeps this, so callers must handle a null member.
            return null;
        }

        /// <summary>
        /// Generates the CodeDom field member that represents the current AProperty property.
        /// </summary>
        /// <returns>
        /// The CodeDom field member that represents the current AProperty property.
        /// </returns>
        public virtual CodeMemberField GenerateFieldMemeber()
        {
            return null;
        }
        /// <summary>
        /// Generates the CodeDom PreSatement member that represents the statement that must occur before the 
        /// current AProperty property field is called.
        /// </summary>
        /// <returns>
        /// The CodeDom statement collection member that represents the statement that must occur before the 
        /// current AProperty property field is called.
        /// </returns>
        public virtual CodeStatementCollection GenerateFieldMemeberPreStatements()
        {
            return new CodeStatementCollection();
        }
        /// <summary>
        /// Generates the CodeDom PostSatement member that represents the statement that must occur after the 
        /// current AProperty field property is called.
        /// </summary>
        /// <returns>
        /// The CodeDom statement collection member that represents the statement that must occur after the current 
        /// AProperty field property is called.
        /// </returns>
        public virtual CodeStatementCollection GenerateFieldMemeberPostStatements()
        {
            return new CodeStatementCollection();
        }

        /// <summary>
        /// Gets the element type of the current TELDATOR element of type AProperty.
        /// </summary>
        /// <returns>
        /// The element type of the current TELDATOR element of type AProperty.
        /// </returns>
        public override TELDATORElementTypes TELDATORElementType
        {
            get { return TELDATORElementTypes.Property; }
        }

        /// <summary>
        /// Copies the values of the source TELDATOR element of type AProperty into the current element.
        /// </summary>
        /// <param name="SourceObject">
        /// The TELDATOR element of type AProperty that is being copied.
        /// </param>
        public override void Copy(object SourceObject)
        {
            base.Copy(SourceObject);
            AProperty SourceElement = (AProperty)SourceObject;
            this.sID = SourceElement.sID;
            this.sValueType = SourceElement.sValueType;
        }

        /// <summary>
        /// Creates a deep copy of the current TELDATOR element of type AProperty.
        /// </summary>
        /// <param name="SourceObject">
        /// The object to be created as a deep copy of the TELDATOR element of type AProperty that is being copied.
        /// </param>
        public override void DeepCopy(object SourceObject)
        {
            base.DeepCopy(SourceObject);
             AProperty SourceElement = (AProperty)SourceObject;
            this.sID = SourceElement.sID;
            this.sValueType = SourceElement.sValueType;
        }

        /// <summary>
        /// Determines whether the current TELDATOR element of type AProperty is valid.
        /// </summary>
        /// <param name="ValidationErrorMessage">
        /// The page's error message.
        /// </param>
        /// <returns>
        /// True if the current TELDATOR element of type AProperty is valid.  False if the current element is not valid.
        /// </returns>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            // The checks run in this order: the ID must be non-empty, must not be a reserved
            // base-class name, and must contain no spaces. Only the first failure is reported, and
            // a failure returns at once.
            if (this.ID.Length > 0)
            {
                if (CoreRoutines.IsPropertyNameOverridable(this.ID))
                {
                    ValidationErrorMessage += "\r\nProperty ID is reserved by the base ADP class.  It cannot be used.";
                    return false;
                }
                else if (this.ID.Contains(" "))
                {
                    ValidationErrorMessage += "\r\nProperty IDs cannot contain spaces.";
                    return false;
                }
            }
            else
            {
                ValidationErrorMessage += "\r\nID needs to be specified for property.";
                return false;
            }
            // The value type is checked only after the ID passes, so one call never reports both
            // problems.
            if(this.ValueType.Length <= 0)
            {
                ValidationErrorMessage += "\r\nValue type needs to be specified for property.";
                return false;
            }
            return true;
        }

        /// <summary>
        /// Load this TELDATOR element by passing in an XML element.
        /// </summary>
        /// <param name="SourceNode">
        /// The XML element to be read.
        /// </param>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // The base reads from the enclosing element. The attributes of this "Property" node
            // are read just below.
            if (SourceNode.ParentNode != null && SourceNode.ParentNode.NodeType == XmlNodeType.Element) base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            if (SourceNode.Name == AProperty.TELDATORRootNodeName)
            {
                // Attributes other than ID and ValueType are ignored. The "Type" attribute is read
                // only by GetFromTELDATOR.
                foreach (XmlAttribute ChildNode in SourceNode.Attributes)
                {
                    switch(ChildNode.Name)
                    {
                        case "ID":
                            this.ID = ChildNode.Value;
                            break;
                        case "ValueType":
                            this.ValueType = ChildNode.Value;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Generate the TELDATOR out as an XML Element from this TELDATOR Element of type AProperty.
        /// </summary>
        /// <param name="ParentDocument">
        /// The Parent document of TELDATOR element reference object to be added to the XML document.
        /// </param>
        /// <param name="ParentNode">
        /// The Parent XML Node that the XML element generated from this TELDATOR element reference will be added to that new node is returned to the user.
        /// </param>
        /// <returns>
        /// The reference XML element that is generated by this TELDATOR element of type AProperty.
        /// </returns>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            XmlElement Root;
            Root = ParentDocument.CreateElement(AProperty.TELDATORRootNodeName);
            Root.SetAttribute("ID", this.ID);
            // Type is written as the enum name, which GetFromTELDATOR parses back with Enum.Parse.
            Root.SetAttribute("Type", this.Type.ToString());
            Root.SetAttribute("ValueType", this.ValueType);
            return Root;
        }
    }

    /// <summary>
    /// A class that represents a custom property that is created in the user interface.  Contains a get value and a set mutator.
    /// </summary>
    public class CustomProperty : AProperty
    {
        #region Default TELDATOR Node Constants
        /// <summary>
        /// TELDATOR root node name for custom property document node.  Value: "CustomProperty"
        /// </summary>
        public const string TELDATORRootNodeName = "CustomProperty";
        #endregion

        /// <summary>
        /// These fields are public, so setting them directly bypasses the PropertyChanged
        /// notification raised by the properties below.
        /// </summary>
        public AValue oGetValue;
        public Mutator.AMutator oSetMutator;

        /// <summary>
        /// Initializes a new instance of the CustomProperty class.
        /// </summary>
        public CustomProperty() { }

        /// <summary>
        /// Initializes a new instance of the CustomProperty class with the specified ID.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        public CustomProperty(string NewID)
            : base(NewID)
        {}

        /// <summary>
        /// Initializes a new instance of the CustomProperty class with the specified ID, and value.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        /// <param name="NewValueType">
        /// The data type of the new property of type AProperty.
        /// </param>
        public CustomProperty(string NewID, string NewValueType)
            : base(NewID, NewValueType)
        {}

        /// <summary>
        /// Initializes a new instance of the CustomProperty class with the specified ID, data type(value type), and 
        /// the specified property of type AValue that was passed into the constructor.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        /// <param name="NewValueType">
        /// The data type of the new property of type AProperty.
        /// </param>
        /// <param name="NewGetValue">
        /// The get value of the new property of type AProperty.
        /// </param>
        public CustomProperty(string NewID, string NewValueType, AValue NewGetValue)
            : this(NewID, NewValueType)
        {
            this.oGetValue = NewGetValue;
        }

        /// <summary>
        /// Initializes a new instance of the CustomProperty class with the specified ID, data type(value type), and 
        /// the specified property of type AValue and property of type AMutator,that were passed into the constructor.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        /// <param name="NewValueType">
        /// The data type of the new property of type AProperty.
        /// </param>
        /// <param name="NewGetValue">
        /// The get value of the new property of type AProperty.
        /// </param>
        /// <param name="NewSetMutator">
        /// The set value of the new property of type AProperty.
        /// </param>
        public CustomProperty(string NewID, string NewValueType, AValue NewGetValue, Mutator.AMutator NewSetMutator)
            : this(NewID, NewValueType, NewGetValue)
        {
            this.oSetMutator = NewSetMutator;
        }

        /// <summary>
        /// Gets or sets the live value of the current proeprty of type CustomProperty.
        /// </summary>
        public AValue GetValue
        {
            get { return oGetValue; }
            set { oGetValue = value; OnPropertyChanged("GetValue"); }
        }

        /// <summary>
        /// Gets or sets the mutator of the current proeprty of type CustomProperty.
        /// </summary>
        public Mutator.AMutator SetMutator
        {
            get { return oSetMutator; }
            set { oSetMutator = value; OnPropertyChanged("SetMutator"); }
        }

        /// <summary>
        /// Gets the Enum type *PropertyTypes.CustomProperty* of the current proeprty of type CustomProperty.
        /// </summary>
        public override PropertyTypes Type
        {
            get
            {
                return PropertyTypes.CustomProperty;
            }
        }
        
        /// <summary>
        /// Generates a shallow copy of the current proeprty of type CustomProperty.
        /// </summary>
        /// <returns>
        /// The new property of the type CustomProperty shallow copy.
        /// </returns>
        public override object Clone()
        {
            CustomProperty NewCopy = new CustomProperty();
            NewCopy.Copy(this);
            return NewCopy;
        }

        /// <summary>
        /// Generates a deep copy of the current proeprty of type CustomProperty.
        /// </summary>
        /// <returns>
        /// The new property of the type CustomProperty deep copy.
        /// </returns>
        public override object DeepClone()
        {
            CustomProperty NewCopy = new CustomProperty();
            NewCopy.DeepCopy(this);
            return NewCopy;
        }

        /// <summary>
        /// Generates a shallow copy of the current proeprty of type CustomProperty.
        /// </summary>
        /// <param name="SourceObject">
        /// The proeprty of type CustomProperty that is being copied.
        /// </param>
        public override void Copy(object SourceObject)
        {
            base.Copy(SourceObject);
            CustomProperty SourceElement = (CustomProperty)SourceObject;
            // The shallow copy shares the get value and mutator objects with the source.
            this.oGetValue = SourceElement.oGetValue;
            this.oSetMutator = SourceElement.oSetMutator;
        }

        /// <summary>
        /// Generates a deep copy of the current proeprty of type CustomProperty.
        /// </summary>
        /// <param name="SourceObject">
        /// The object to be created as a deep copy of the proeprty of type CustomProperty that is being copied.
        /// </param>
        public override void DeepCopy(object SourceObject)
        {
            base.DeepCopy(SourceObject);
            CustomProperty SourceElement = (CustomProperty)SourceObject;
            // A null on the source leaves this instance's current value in place instead of
            // clearing it.
            if (SourceElement.oGetValue != null) this.oGetValue = (AValue)SourceElement.oGetValue.DeepClone();
            if (SourceElement.oSetMutator != null) this.oSetMutator = (Mutator.AMutator)SourceElement.oSetMutator.DeepClone();
        }

        /// <summary>
        /// Load this TELDATOR element by passing in an XML element.
        /// </summary>
        /// <param name="SourceNode">
        /// The XML element to be read.
        /// </param>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            if (SourceNode.ParentNode != null && SourceNode.ParentNode.NodeType == XmlNodeType.Element) base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            if (SourceNode.Name == CustomProperty.TELDATORRootNodeName)
            {
                // As in the other loaders, every child node must be an element, or the cast
                // throws.
                foreach (XmlElement ChildNode in SourceNode.ChildNodes)
                {
                    switch(ChildNode.Name)
                    {
                        case "GetValue":
                            this.GetValue = AValue.GetFromTELDATOR((XmlElement)ChildNode.FirstChild);
                            break;
                        case "SetMutator":
                            this.SetMutator = Mutator.AMutator.GetFromTELDATOR((XmlElement)ChildNode.FirstChild);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Generate the TELDATOR out as an XML Element from this TELDATOR Element of type CustomProperty.
        /// </summary>
        /// <param name="ParentDocument">
        /// The Parent document of TELDATOR element reference object to be added to the XML document.
        /// </param>
        /// <param name="ParentNode">
        /// The Parent XML Node that the XML element generated from this TELDATOR element reference will be added to that new node is returned to the user.
        /// </param>
        /// <returns>
        /// The reference XML element that is generated by this TELDATOR element of type CustomProperty.
        /// </returns>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // The base "Property" element carries ID, Type and ValueType. The CustomProperty
            // element is nested inside it, which is the layout GetFromTELDATOR expects when it reads
            // FirstChild.
            XmlElement Root = base.GenerateTELDATOR(ParentDocument, ParentNode);
            XmlElement TempRoot;
            TempRoot = ParentDocument.CreateElement(CustomProperty.TELDATORRootNodeName);
            Root.AppendChild(TempRoot);
            if (this.GetValue != null)
            {
                TempRoot.AppendChild(ParentDocument.CreateElement("GetValue"));
                TempRoot.LastChild.AppendChild(this.GetValue.GenerateTELDATOR(ParentDocument, TempRoot.LastChild));  
            }
            if (this.SetMutator != null)
            {
                TempRoot.AppendChild(ParentDocument.CreateElement("SetMutator"));
                TempRoot.LastChild.AppendChild(this.SetMutator.GenerateTELDATOR(ParentDocument, TempRoot.LastChild));
            }
            return Root;
        }

        /// <summary>
        /// Generates the CodeDom property member that represents the current CustomProperty property.
        /// </summary>
        /// <returns>
        /// The CodeDom property member that represents the current CustomProperty property.
        /// </returns>
        public override CodeMemberProperty GeneratePropertyMember()
        {
            CodeMemberProperty Box = new CodeMemberProperty();
            Box.Name = this.ID;
            Box.Attributes = MemberAttributes.Public;
            // Names that the base class allows to be overridden get "override". Any other name is
            // sealed with Final, so it is not virtual in the generated code.
            if (CoreRoutines.IsPropertyNameOverridable(this.ID))
            {
                Box.Attributes |= MemberAttributes.Override;
            }
            else
            {
                Box.Attributes |= MemberAttributes.Final;
            }
            // When the type name does not resolve, the raw string is used as the type reference,
            // and the generated code only compiles if that name exists there.
            Type dotNetType = CoreRoutines.GetTypeFromName(this.ValueType);
            if (dotNetType != null)
            {
                Box.Type = new CodeTypeReference(dotNetType);
            }
            else
            {
                Box.Type = new CodeTypeReference(this.ValueType);
            }
            if(this.GetValue!=null)
            {
                Box.HasGet = true;
                // The getter body follows this order: the value's setup statements, then the
                // return, then the trailing statements. Any trailing statements come after the
                // return, so they sit after it in the generated getter.
                Box.GetStatements.AddRange(this.GetValue.GeneratePreStatements());
                CodeStatement TempStatement = this.GetValue.GenerateReturnStatement();
                if (TempStatement != null) Box.GetStatements.Add(TempStatement);
                Box.GetStatements.AddRange(this.GetValue.GeneratePostStatements());
            }
            if (this.SetMutator != null)
            {
                // A property without a mutator gets no setter, so the generated property is
                // read-only.
                Box.HasSet = true;
                Box.SetStatements.AddRange(this.SetMutator.GeneratePreStatements());
                CodeStatement TempStatement = this.SetMutator.GenerateStatement();
                if (TempStatement != null) Box.SetStatements.Add(TempStatement);
                Box.SetStatements.AddRange(this.SetMutator.GeneratePostStatements());
            }
            return Box;
        }

        /// <summary>
        /// Determines whether the current TELDATOR element reference is valid.
        /// </summary>
        /// <param name="ValidationErrorMessage">
        /// The page's error message.
        /// </param>
        /// <returns>
        /// True if the reference is valid, otherwise false.
        /// </returns>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool TempReturn = true;
            // Validation of the get value and mutator is skipped when the base checks fail, so
            // only the base messages appear.
            if (base.IsElementValid(ref ValidationErrorMessage))
            {
                if (this.GetValue != null)
                {
                    if (!this.GetValue.IsElementValid(ref ValidationErrorMessage)) TempReturn = false;
                }
                if (this.SetMutator != null)
                {
                    if (!this.SetMutator.IsElementValid(ref ValidationErrorMessage)) TempReturn = false;
                }
            }
            else TempReturn = false;
            return TempReturn;
        }
    }

    /// <summary>
    /// A generic custom property that is created in the user interface.
    /// </summary>
    public class GenericProperty : AProperty
    {
        #region Default TELDATOR Node Constants
        /// <summary>
        /// TELDATOR root node name for generic property document node.  Value: "GenericProperty"
        /// </summary>
        public const string TELDATORRootNodeName = "GenericProperty";
        #endregion

        public GenericProperty() { }

        public GenericProperty(string NewID)
            : base(NewID)
        {}

        public GenericProperty(string NewID, string NewValueType)
            : base(NewID, NewValueType)
        {}

        /// <summary>
        /// Gets the Enum type *PropertyTypes.GenericProperty* of the current proeprty of type GenericProperty.
        /// </summary>
        public override PropertyTypes Type
        {
            get
            {
                return PropertyTypes.GenericProperty;
            }
        }


        /// <summary>
        /// Generates a shallow copy of the current property of type GenericProperty.
        /// </summary>
        /// <returns>
        /// The new property of the type GenericProperty shallow copy.
        /// </returns>
        public override object Clone()
        {
            GenericProperty NewCopy = new GenericProperty();
            NewCopy.Copy(this);
            return NewCopy;
        }

        /// <summary>
        /// Generates a deep copy of the current property of type GenericProperty.
        /// </summary>
        /// <returns>
        /// The new property of the type GenericProperty deep copy.
        /// </returns>
        public override object DeepClone()
        {
            GenericProperty NewCopy = new GenericProperty();
            NewCopy.DeepCopy(this);
            return NewCopy;
        }

        public override CodeMemberProperty GeneratePropertyMember()
        {
            // Always returns null, because the base returns null. Generic properties produce no
            // property member.
            return base.GeneratePropertyMember();
        }

        /// <summary>
        /// Load this TELDATOR element by passing in an XML element.
        /// </summary>
        /// <param name="SourceNode">
        /// The XML element to be read.
        /// </param>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Only ID and ValueType are read, through the parent element. The GenericProperty node
            // itself carries no data.
            if (SourceNode.ParentNode != null && SourceNode.ParentNode.NodeType == XmlNodeType.Element) base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
        }

        /// <summary>
        /// Generate the TELDATOR out as an XML Element from this TELDATOR Element of type GenericProperty.
        /// </summary>
        /// <param name="ParentDocument">
        /// The Parent document of TELDATOR element reference object to be added to the XML document.
        /// </param>
        /// <param name="ParentNode">
        /// The Parent XML Node that the XML element generated from this TELDATOR element reference will be added to that new node is returned to the user.
        /// </param>
        /// <returns>
        /// The reference XML element that is generated by this TELDATOR element of type GenericProperty.
        /// </returns>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            XmlElement Root = base.GenerateTELDATOR(ParentDocument, ParentNode);
            XmlElement TempRoot;
            TempRoot = ParentDocument.CreateElement(GenericProperty.TELDATORRootNodeName);
            Root.AppendChild(TempRoot);
            return Root;
        }
    }

    /// <summary>
    /// A class that represents a standard property that is created in the user interface.  Contains one instance of a class derived from AValue.
    /// </summary>
    public class StandardProperty : AProperty
    {
        #region Default TELDATOR Node constants
        /// <summary>
        /// TELDATOR root node name for standard property document node.  Value: "StandardProperty"
        /// </summary>
        public const string TELDATORRootNodeName = "StandardProperty";
        #endregion

        private AValue oDefaultValue;
        private string sFieldName = "";

        /// <summary>
        /// Initializes a new instance of the StandardProperty class.
        /// </summary>
        public StandardProperty() { }

        /// <summary>
        /// Initializes a new instance of the StandardProperty class with the specified ID.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        public StandardProperty(string NewID)
            : base(NewID)
        {}

        /// <summary>
        /// Initializes a new instance of the StandardProperty class with the specified ID, and value.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        /// <param name="NewValueType">
        /// The data type of the new property of type AProperty.
        /// </param>
        public StandardProperty(string NewID, string NewValueType)
            : base(NewID, NewValueType)
        {}

        /// <summary>
        /// Initializes a new instance of the StandardProperty class with the specified ID, a data type(value type), and 
        /// the specified field name that was passed into the constructor.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        /// <param name="NewValueType">
        /// The data type of the new property of type AProperty.
        /// </param>
        /// <param name="NewFieldName">
        /// The field name of the the standard property.
        /// </param>
        public StandardProperty(string NewID, string NewValueType, string NewFieldName)
            : this(NewID, NewValueType)
        {
            this.sFieldName = NewFieldName;
        }

        /// <summary>
        /// Initializes a new instance of the StandardProperty class with the specified ID, data type(value type), and field name, and 
        /// the specified value.
        /// </summary>
        /// <param name="NewID">
        /// The ID of the new property of type AProperty.
        /// </param>
        /// <param name="NewValueType">
        /// The data type of the new property of type AProperty.
        /// </param>
        /// <param name="NewFieldName">
        /// The field name of the the standard property.
        /// </param>
        /// <param name="NewDefaultValue">
        /// The default property value of the standard property.
        /// </param>
        public StandardProperty(string NewID, string NewValueType, string NewFieldName, AValue NewDefaultValue)
            : this(NewID, NewValueType, NewFieldName)
        {
            this.oDefaultValue = NewDefaultValue;
        }

        /// <summary>
        /// Gets or sets the field name of the current proeprty of type StandardProperty.
        /// </summary>
        public string FieldName
        {
            get { return sFieldName; }
            set { sFieldName = value; OnPropertyChanged("FieldName"); }
        }

        /// <summary>
        /// Gets or sets the default value of the current proeprty of type StandardProperty.
        /// </summary>
        public AValue DefaultValue
        {
            get { return oDefaultValue; }
            set { oDefaultValue = value; OnPropertyChanged("DefaultValue"); }
        }

        /// <summary>
        /// Gets the Enum type *PropertyTypes.StandardProperty* of the current proeprty of type StandardProperty.
        /// </summary>
        public override PropertyTypes Type
        {
            get
            {
                return PropertyTypes.StandardProperty;
            }
        }

        /// <summary>
        /// Generates a copy of the current proeprty of type StandardProperty.
        /// </summary>
        /// <returns>
        /// The new property of the type StandardProperty copy.
        /// </returns>
        public override object Clone()
        {
            StandardProperty NewCopy = new StandardProperty();
            NewCopy.Copy(this);
            return NewCopy;
        }

        /// <summary>
        /// Generates a deep copy of the current proeprty of type StandardProperty.
        /// </summary>
        /// <returns>
        /// The new property of the type StandardProperty deep copy.
        /// </returns>
        public override object DeepClone()
        {
            StandardProperty NewCopy = new StandardProperty();
            NewCopy.DeepCopy(this);
            return NewCopy;
        }

        /// <summary>
        /// Generates a copy of the current proeprty of type StandardProperty.
        /// </summary>
        /// <param name="SourceObject">
        /// The proeprty of type StandardProperty that is being copied.
        /// </param>
        public override void Copy(object SourceObject)
        {
            base.Copy(SourceObject);
            StandardProperty SourceElement = (StandardProperty)SourceObject;
            this.sFieldName = SourceElement.sFieldName;
            // Even this shallow copy deep-clones the default value, unlike the other Copy methods.
            // If the source has a null default value, the current one is kept.
            if (SourceElement.oDefaultValue != null) this.oDefaultValue = (AValue)SourceElement.oDefaultValue.DeepClone();
        }

        /// <summary>
        /// Generates a deep copy of the current proeprty of type StandardProperty.
        /// </summary>
        /// <param name="SourceObject">
        /// The object to be created as a deep copy of the proeprty of type StandardProperty that is being copied.
        /// </param>
        public override void DeepCopy(object SourceObject)
        {
            base.DeepCopy(SourceObject);
            StandardProperty SourceElement = (StandardProperty)SourceObject;
            this.sFieldName = SourceElement.sFieldName;
            if (SourceElement.oDefaultValue != null) this.oDefaultValue = (AValue)SourceElement.oDefaultValue.DeepClone();
        }

        /// <summary>
        /// Load this TELDATOR element by passing in an XML element.
        /// </summary>
        /// <param name="SourceNode">
        /// The XML element to be read.
        /// </param>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            if (SourceNode.ParentNode != null && SourceNode.ParentNode.NodeType == XmlNodeType.Element) base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            if (SourceNode.Name == StandardProperty.TELDATORRootNodeName)
            {
                // The field name is an attribute on this node, while the default value is a child
                // element, so the two are read in separate passes.
                foreach (XmlAttribute ChildNode in SourceNode.Attributes)
                {
                    switch (ChildNode.Name)
                    {
                        case "FieldName":
                            this.FieldName = ChildNode.Value;
                            break;
                    }
                }
                foreach (XmlElement ChildNode in SourceNode.ChildNodes)
                {
                    switch(ChildNode.Name)
                    {
                        case "DefaultValue":
                            this.DefaultValue = AValue.GetFromTELDATOR((XmlElement)ChildNode.FirstChild);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Generate the TELDATOR out as an XML Element from this TELDATOR Element of type StandardProperty.
        /// </summary>
        /// <param name="ParentDocument">
        /// The Parent document of TELDATOR element reference object to be added to the XML document.
        /// </param>
        /// <param name="ParentNode">
        /// The Parent XML Node that the XML element generated from this TELDATOR element reference will be added to that new node is returned to the user.
        /// </param>
        /// <returns>
        /// The reference XML element that is generated by this TELDATOR element of type StandardProperty.
        /// </returns>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            XmlElement Root = base.GenerateTELDATOR(ParentDocument, ParentNode);
            XmlElement TempRoot;
            TempRoot = ParentDocument.CreateElement(StandardProperty.TELDATORRootNodeName);
            TempRoot.SetAttribute("FieldName", this.FieldName);
            if (this.oDefaultValue != null)
            {
                TempRoot.AppendChild(ParentDocument.CreateElement("DefaultValue"));
                // Root.LastChild is the base element's last child, not the new "DefaultValue"
                // wrapper. This is because TempRoot is attached to Root only after this point.
                TempRoot.LastChild.AppendChild(this.oDefaultValue.GenerateTELDATOR(ParentDocument, Root.LastChild));
            }
            // The StandardProperty element is attached after it has been filled. The loader finds
            // it as the first child of "Property".
            Root.AppendChild(TempRoot);
            return Root;
        }

        /// <summary>
        /// Generates the CodeDom property member that represents the current StandardProperty property.
        /// </summary>
        /// <returns>
        /// The CodeDom property member that represents the current StandardProperty property.
        /// </returns>
        public override CodeMemberProperty GeneratePropertyMember()
        {
            CodeMemberProperty Box = new CodeMemberProperty();
            Box.Name = this.ID;
            Box.Attributes = MemberAttributes.Public;
            if (CoreRoutines.IsPropertyNameOverridable(this.ID))
            {
                Box.Attributes |= MemberAttributes.Override;
            }
            else
            {
                Box.Attributes |= MemberAttributes.Final;
            }
            Type dotNetType = CoreRoutines.GetTypeFromName(this.ValueType);
            if (dotNetType != null)
            {
                Box.Type = new CodeTypeReference(dotNetType);
            }
            else
            {
                Box.Type = new CodeTypeReference(this.ValueType);
            }
            Box.HasGet = true;
            // The generated getter returns the named field, and the generated setter assigns value
            // to it. FieldName must match the field produced by GenerateFieldMemeber.
            Box.GetStatements.Add(new CodeMethodReturnStatement(new CodeArgumentReferenceExpression(this.FieldName)));
            Box.HasSet = true;
            Box.SetStatements.Add(new CodeAssignStatement(new CodeArgumentReferenceExpression(this.FieldName), new CodePropertySetValueReferenceExpression()));
            return Box;
        }

        /// <summary>
        /// Generates the CodeDom field member that represents the current StandardProperty property.
        /// </summary>
        /// <returns>
        /// The CodeDom field member that represents the current StandardProperty property.
        /// </returns>
        public override CodeMemberField GenerateFieldMemeber()
        {
            CodeMemberField Box = new CodeMemberField();
            Box.Name = this.FieldName;
            // The field has no initializer, so any setup from the default value comes only from
            // the pre and post statements below.
            Box.Attributes = MemberAttributes.Private;
            Type dotNetType = CoreRoutines.GetTypeFromName(this.ValueType);
            if (dotNetType != null)
            {
                Box.Type = new CodeTypeReference(dotNetType);
            }
            else
            {
                Box.Type = new CodeTypeReference(this.ValueType);
            }
            return Box;
        }

        /// <summary>
        /// Generates the CodeDom PreSatement member that represents the statement that must occur before the 
        /// current StandardProperty property field is called.
        /// </summary>
        /// <returns>
        /// The CodeDom statement collection member that represents the statement that must occur before the 
        /// current StandardProperty property field is called.
        /// </returns>
        public override CodeStatementCollection GenerateFieldMemeberPreStatements()
        {
            CodeStatementCollection Statements = new CodeStatementCollection();
            if (this.DefaultValue != null) Statements.AddRange(this.DefaultValue.GeneratePreStatements());
            return Statements;
        }

        /// <summary>
        /// Generates the CodeDom PostSatement member that represents the statement that must occur after the 
        /// current StandardProperty field property is called.
        /// </summary>
        /// <returns>
        /// The CodeDom statement collection member that represents the statement that must occur after the current 
        /// StandardProperty property field is called.
        /// </returns>
        public override CodeStatementCollection GenerateFieldMemeberPostStatements()
        {
            CodeStatementCollection Statements = new CodeStatementCollection();
            if (this.DefaultValue != null) Statements.AddRange(this.DefaultValue.GeneratePostStatements());
            return Statements;
        }

        /// <summary>
        /// Determines whether the current TELDATOR element reference is valid.
        /// </summary>
        /// <param name="ValidationErrorMessage">
        /// The page's error message.
        /// </param>
        /// <returns>
        /// True if the reference is valid, otherwise false.
        /// </returns>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool TempReturn = true;
          if (base.IsElementValid(ref ValidationErrorMessage))
            {
                if (this.DefaultValue != null)
                {
                    if (!this.DefaultValue.IsElementValid(ref ValidationErrorMessage)) TempReturn = false;
                }
                if (this.FieldName.Length > 0)
                {
                    // A reserved field name returns false at once. Other field problems only set
                    // the flag, so the default value's messages may already have been added.
                    if (CoreRoutines.IsPropertyNameOverridable(this.FieldName))
                    {
                        ValidationErrorMessage += "\r\nField name is reserved by the base ADP class.  It cannot be used.";
                        return false;
                    }
                    else if (this.FieldName.Contains(" "))
                    {
                        ValidationErrorMessage += "\r\nField name cannot contain spaces.";
                        TempReturn = false;
                    }
                }
                else
                {
                    // An empty field name is invalid even though the base ID check passed.
                    // ConvertType avoids this by deriving the name as "s" plus the ID.
                    ValidationErrorMessage += "\r\nField Name needs to be specified for a standard property.";
                    TempReturn = false;
                }
            }
            else TempReturn = false;
            return TempReturn;
        }
    }
}

/*
 * Holds an arc segment given by a start point, a radius value, an end point and a sweep-direction
 * flag. It moves that segment to and from XML, to CodeDOM code, and into shallow or deep copies of
 * itself. Each property setter raises its own change event and then the general property-changed
 * notification. LoadFromTELDATOR and GenerateTELDATOR both go through the base class first,
 * because this type's XML element is nested inside the base's elements. The code-generation
 * methods turn the members into a constructor call for the library's RadiusComponent, plus
 * whatever statements the members need before and after it. Null members are skipped throughout,
 * except in the constructor arguments, which are added all together or not at all.
 */
using System;
using System.Xml;
using System.CodeDom;
using System.Windows.Forms; 

using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORCore.Elements;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORCore.Elements.Point;
using WeltaRia.PKLibrary;

namespace ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent
{
	/// <summary>
	/// Radius component defined by a start point, a radius and an end point.
	/// </summary>
	public class StartPointRadiusEndPointRadiusComponent : ARadiusComponent
	{
        #region Class Definition
        /// <summary>
        /// Element name that LoadFromTELDATOR expects and GenerateTELDATOR writes; both sides must agree or
        /// saved documents will not reload.
        /// </summary>
        public const string TELDATORRootNodeName = "StartPointRadiusEndPointRadiusComponent";
        /// <summary>
        /// The three object members stay null until they are set or loaded, and the methods below
        /// test them for null before use; the flag defaults to false.
        /// </summary>
        private TwoDimensionalPoint oStartPoint;
        private AValue oRadius;
        private TwoDimensionalPoint oEndPoint;
        private bool bNegativeSweep = false;
        #endregion
        #region TELDATOR Property Definition
        public TwoDimensionalPoint StartPoint
        {
            get
            {
                return oStartPoint;
            }
            set
            {
                // The specific event and then PropertyChanged fire only when the new value differs
                // by !=, so assigning the same value again raises nothing; Radius, EndPoint and
                // NegativeSweep follow the same pattern.
                if (oStartPoint != value)
                {
                    oStartPoint = value;
                    OnStartPointChanged();
                    OnPropertyChanged("StartPoint");
                }
            }
        }
        public AValue Radius
        {
            get
            {
                return oRadius;
            }
            set
            {
                if (oRadius != value)
                {
                    oRadius = value;
                    OnRadiusChanged();
                    OnPropertyChanged("Radius");
                }
            }
        }
        public TwoDimensionalPoint EndPoint
        {
            get
            {
                return oEndPoint;
            }
            set
            {
                if (oEndPoint != value)
                {
                    oEndPoint = value;
                    OnEndPointChanged();
                    OnPropertyChanged("EndPoint");
                }
            }
        }
        public bool NegativeSweep
        {
            get
            {
                return bNegativeSweep;
            }
            set
            {
                if (bNegativeSweep != value)
                {
                    bNegativeSweep = value;
                    OnNegativeSweepChanged();
                    OnPropertyChanged("NegativeSweep");
                }
            }
        }
        #endregion
        #region TELDATORElement Event Corresponding to TELDATOR Property Definition
        public event System.EventHandler StartPointChanged;
        public event System.EventHandler RadiusChanged;
        public event System.EventHandler EndPointChanged;
        public event System.EventHandler NegativeSweepChanged;
        #endregion
        #region TELDATORElement Protected Event Firing Methods Corresponding to TELDATOR Property Definition
        /// <summary>
        /// Each of these raises its event with empty arguments and this instance as sender; being
        /// virtual, a subclass override decides whether the event is still raised.
        /// </summary>
        protected virtual void OnStartPointChanged()
        {
            if (StartPointChanged != null)
            {
                StartPointChanged(this, new EventArgs());
            }
        }
        protected virtual void OnRadiusChanged()
        {
            if (RadiusChanged != null)
            {
                RadiusChanged(this, new EventArgs());
            }
        }
        protected virtual void OnEndPointChanged()
        {
            if (EndPointChanged != null)
            {
                EndPointChanged(this, new EventArgs());
            }
        }
        protected virtual void OnNegativeSweepChanged()
        {
            if (NegativeSweepChanged != null)
            {
                NegativeSweepChanged(this, new EventArgs());
            }
        }
        #endregion
        #region Class Properties
       
        /// <summary>
		/// type of this radius component
		/// </summary>
		public override RadiusComponentTypes RadiusComponentType
		{
			get
			{
				return RadiusComponentTypes.StartPointRadiusEndPointRadiusComponent;
			}
		}

		#endregion

		#region Class Creation
		/// <summary>
		/// Constructor
		/// </summary>
		public StartPointRadiusEndPointRadiusComponent():base()
		{
		}


		#endregion

		#region Namespace Cloning and Copy Methods


		/// <summary>
		/// Clone the object to form a new instance
		/// that contains duplicate of all properties
		/// of source object
		/// </summary>
		/// <returns>A new object</returns>
		public override object Clone()
		{
			// Clone is shallow: Copy makes the new instance refer to the same point and radius
			// objects, so editing a point through either component changes both.
			StartPointRadiusEndPointRadiusComponent ReturnClone = new StartPointRadiusEndPointRadiusComponent();

			ReturnClone.Copy(this);

			return (object)ReturnClone;
		}

		public override object DeepClone()
		{
			StartPointRadiusEndPointRadiusComponent ReturnClone = new StartPointRadiusEndPointRadiusComponent();

			// DeepCopy gives the new instance its own copy of each member that is non-null in the
			// source.
			ReturnClone.DeepCopy(this);

			return (object)ReturnClone;
		}

		/// <summary>
		/// Copy one object into another
		/// </summary>
		/// <param name="SourceObject">Source object of same type implementing IEDML</param>
		public override void Copy(object SourceObject)
		{
			base.Copy(SourceObject);

			// The cast throws InvalidCastException when SourceObject is not this type.
			StartPointRadiusEndPointRadiusComponent SourceSPERCObject = (StartPointRadiusEndPointRadiusComponent)SourceObject;

            // The fields are assigned directly rather than through the properties, so no change
            // events fire for copied values.
            this.oStartPoint = SourceSPERCObject.oStartPoint;
            this.oRadius = SourceSPERCObject.oRadius;
            this.oEndPoint = SourceSPERCObject.oEndPoint;
            this.bNegativeSweep = SourceSPERCObject.bNegativeSweep;
		}

		public override void DeepCopy(object SourceObject)
		{
			base.DeepCopy (SourceObject);
			StartPointRadiusEndPointRadiusComponent SourceSPERCObject = (StartPointRadiusEndPointRadiusComponent)SourceObject;

			// A null member in the source is not copied: the target keeps what it already had,
			// which is null on an instance fresh from DeepClone but an existing value when
			// DeepCopy is called on a populated object.
			if(SourceSPERCObject.oStartPoint != null) this.oStartPoint = (TwoDimensionalPoint)SourceSPERCObject.oStartPoint.DeepClone();
            if (SourceSPERCObject.oRadius != null) this.oRadius = (AValue)SourceSPERCObject.oRadius.DeepClone();
            if (SourceSPERCObject.oEndPoint != null) this.oEndPoint = (TwoDimensionalPoint)SourceSPERCObject.oEndPoint.DeepClone();
			this.bNegativeSweep = SourceSPERCObject.bNegativeSweep;
		}

		#endregion
		
		#region Namespace TELDATOR Methods

		public override void LoadFromTELDATOR(XmlElement SourceNode)
		{
			// The base class fields are stored on the parent element, so the base is loaded from
			// the parent before this element's own data is read.
			if (SourceNode.ParentNode != null)
				if (SourceNode.ParentNode.NodeType == XmlNodeType.Element)
					base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);

			// An element with any other name is ignored, and this component's members keep their
			// current values.
			if (SourceNode.Name == TELDATORRootNodeName)
			{
				foreach(XmlAttribute SourceAttribute in SourceNode.Attributes)
				{
					switch(SourceAttribute.Name)
					{
						case "NegativeSweep":
							// Boolean.Parse accepts the True or False text that GenerateTELDATOR
							// writes, ignoring case, and throws FormatException for anything else;
							// assigning through the property raises NegativeSweepChanged during
							// loading.
							NegativeSweep = Boolean.Parse(SourceAttribute.Value);
							break;
					}
				}
                // Each wrapper element holds the actual point or value as its first child; child
                // names other than these three are skipped.
                foreach (XmlElement SourceChildNode in SourceNode.ChildNodes)
                {
                    switch (SourceChildNode.Name)
                    {
                        case "StartPoint":
                            // The new point is assigned before it is filled, so StartPointChanged
                            // fires while the point still has its default contents; EndPoint
                            // follows the same order.
                            StartPoint = new TwoDimensionalPoint();
                            StartPoint.LoadFromTELDATOR((XmlElement)SourceChildNode.FirstChild);
                            break;
                        case "Radius":
                            // The radius object comes from the static AValue.GetFromTELDATOR
                            // rather than being constructed here.
                            Radius = AValue.GetFromTELDATOR((XmlElement)SourceChildNode.FirstChild);
                            break;
                        case "EndPoint":
                            EndPoint = new TwoDimensionalPoint();
                            EndPoint.LoadFromTELDATOR((XmlElement)SourceChildNode.FirstChild);
                            break;
                    }
                }
			}
		}

		public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
		{
			// The base writes the outer nodes; this element is nested under the deepest of them,
			// mirroring how LoadFromTELDATOR climbs to the parent.
			XmlElement TopLevelElement = base.GenerateTELDATOR(ParentDocument,ParentNode);
			XmlElement ReturnElement = ParentDocument.CreateElement(TELDATORRootNodeName);
			CoreRoutines.GetDeepestChild(TopLevelElement).AppendChild(ReturnElement);
			
			// bool.ToString writes True or False, the form LoadFromTELDATOR parses back.
			ReturnElement.SetAttribute("NegativeSweep",NegativeSweep.ToString());
			

            // Each member is written as a wrapper element whose single child the member produces
            // itself, and LastChild is the wrapper just appended; null members are left out, and a
            // later load then leaves them unset.
            if (this.StartPoint != null)
            {
                ReturnElement.AppendChild(ParentDocument.CreateElement("StartPoint"));
                ReturnElement.LastChild.AppendChild(this.StartPoint.GenerateTELDATOR(ParentDocument, ReturnElement.LastChild));
            }
            if (this.Radius != null)
            {
                ReturnElement.AppendChild(ParentDocument.CreateElement("Radius"));
                ReturnElement.LastChild.AppendChild(this.Radius.GenerateTELDATOR(ParentDocument, ReturnElement.LastChild));
            }
            if (this.EndPoint != null)
            {
                ReturnElement.AppendChild(ParentDocument.CreateElement("EndPoint"));
                ReturnElement.LastChild.AppendChild(this.EndPoint.GenerateTELDATOR(ParentDocument, ReturnElement.LastChild));
            }


            // The outermost element from the base is returned, not ReturnElement, so the caller
            // receives and attaches the whole nested chain.
            return TopLevelElement;
		}
		#endregion

		#region Namespace Code Generation Methods

		public override CodeExpressionCollection GenerateExpression()
		{
			CodeExpressionCollection ReturnCollection =  base.GenerateExpression();
			
			CodeObjectCreateExpression LRadiusComponentConstructor = new CodeObjectCreateExpression(typeof(WeltaRia.PKLibrary.RadiusComponent));

            // Arguments are added only when all three members are set; otherwise the collection
            // gets a constructor call with no parameters. The argument order is start point, end
            // point, radius and then the sweep flag, which differs from the property order.
            if (this.StartPoint != null && this.Radius != null && this.EndPoint != null)
            {
                LRadiusComponentConstructor.Parameters.Add(this.StartPoint.GeneratePointCreationExpression());
                LRadiusComponentConstructor.Parameters.Add(this.EndPoint.GeneratePointCreationExpression());
                LRadiusComponentConstructor.Parameters.Add(this.Radius.GenerateExpression());
                LRadiusComponentConstructor.Parameters.Add(new CodePrimitiveExpression(this.NegativeSweep));
            }
            ReturnCollection.Add(LRadiusComponentConstructor);

			return ReturnCollection;

		}

		public override CodeStatementCollection GeneratePreStatements()
		{
			CodeStatementCollection ReturnCollection = base.GeneratePreStatements();

            // Like GenerateExpression, these members are checked for null, so an incomplete
            // component contributes statements only for the members that are set.
            if (this.StartPoint != null) ReturnCollection.AddRange(this.StartPoint.GeneratePreStatements());
            if (this.Radius != null) ReturnCollection.AddRange(this.Radius.GeneratePreStatements());
            if (this.EndPoint != null) ReturnCollection.AddRange(this.EndPoint.GeneratePreStatements());
   
			return ReturnCollection;
		}

		public override CodeStatementCollection GeneratePostStatements()
		{
            // Unlike GeneratePreStatements, this starts from a new empty collection instead of the
            // base's result, so it holds only the members' post statements.
            CodeStatementCollection ReturnCollection = new CodeStatementCollection();

            if (this.StartPoint != null) ReturnCollection.AddRange(this.StartPoint.GeneratePostStatements());
            if (this.Radius != null) ReturnCollection.AddRange(this.Radius.GeneratePostStatements());
            if (this.EndPoint != null) ReturnCollection.AddRange(this.EndPoint.GeneratePostStatements());

			return ReturnCollection;
		}

		#endregion

		#region Namespace Miscellaneous Methods

		public override bool IsElementValid(ref string ValidationErrorMessage)
		{
			bool ReturnValue = true;

			// Members are checked only when the base passes. Each member that is set is still
			// validated after an earlier one fails, so each can add to ValidationErrorMessage. An
			// unset member is not treated as an error.
			if(base.IsElementValid(ref ValidationErrorMessage))
			{
                if (this.StartPoint != null)
                {
                    if (!this.StartPoint.IsElementValid(ref ValidationErrorMessage))
                        ReturnValue = false;
                }
                if (this.Radius != null)
                {
                    if (!this.Radius.IsElementValid(ref ValidationErrorMessage))
                        ReturnValue = false;
                }
                if (this.EndPoint != null)
                {
                    if (!this.EndPoint.IsElementValid(ref ValidationErrorMessage))
                        ReturnValue = false;
                }
			}
			else
			{
				ReturnValue = false;
			}

			return ReturnValue;
		}


		#endregion
	}
}

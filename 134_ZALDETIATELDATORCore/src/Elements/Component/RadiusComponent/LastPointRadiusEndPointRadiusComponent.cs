/*
 * Models an arc that starts where the previous component ends, defined by a radius, an end point
 * and a NegativeSweep flag. It writes itself to XML by nesting its own element inside the deepest
 * child of the base class's output, and LoadFromTELDATOR reads the base data back from that
 * element's parent. For code generation it builds a RadiusComponent creation expression and
 * gathers pre and post statements from whichever members are set. Each setter raises its own event
 * and OnPropertyChanged only when the value changes. Copy shares member objects with the source,
 * while DeepCopy clones them.
 */
using System;
using System.Xml;
using System.CodeDom;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORCore.Elements.Point;

namespace ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent
{
    public class LastPointRadiusEndPointRadiusComponent : ARadiusComponent
    {
        #region XML Constants
        // Root node name.
        public const string TELDATORRootNodeName = "LastPointRadiusEndPointRadiusComponent";
        #endregion

        #region Members & Objects
        // Radius.
        private AValue oRadius;
        /// <summary>
        /// Raised by the Radius setter after the field is updated, before OnPropertyChanged.
        /// </summary>
        public event System.EventHandler RadiusChanged;

        // End point.
        private TwoDimensionalPoint oEndPoint;
        public event System.EventHandler EndPointChanged;

        // Negative sweep.
        private bool bNegativeSweep;
        /// <summary>
        /// The flag defaults to false and is written to XML as an attribute rather than as a child
        /// element.
        /// </summary>
        public event System.EventHandler NegativeSweepChanged;
        #endregion
        #region Mem Var Methods

        /// <summary>
        /// Each raiser does nothing when no handler is attached; otherwise it passes this component
        /// as sender and a new EventArgs.
        /// </summary>
        protected virtual void OnRadiusChanged() { if (RadiusChanged != null) RadiusChanged(this, new EventArgs()); }
        protected virtual void OnEndPointChanged() { if (EndPointChanged != null) EndPointChanged(this, new EventArgs()); }
        protected virtual void OnNegativeSweepChanged() { if (NegativeSweepChanged != null) NegativeSweepChanged(this, new EventArgs()); }

        #endregion

        /// <summary>
        /// Radius and EndPoint start null and NegativeSweep false, so GenerateExpression produces
        /// an argument-less creation until both objects are set.
        /// </summary>
        public LastPointRadiusEndPointRadiusComponent()
        {
        } // LastPointRadiusEndPointRadiusComponent.

        #region Properties

        public AValue Radius
        {
            get { return oRadius; } // Get.
            set
            {
                // Assigning the value already held raises neither RadiusChanged nor
                // OnPropertyChanged.
                if (oRadius != value)
                {
                    oRadius = value;
                    OnRadiusChanged();
                    OnPropertyChanged("Radius");
                } // If.
            } // Set.
        } // Radius.

        public TwoDimensionalPoint EndPoint
        {
            get { return oEndPoint; } // Get.
            set
            {
                // As with Radius, only a different value triggers EndPointChanged and
                // OnPropertyChanged; null is accepted.
                if (oEndPoint != value)
                {
                    oEndPoint = value;
                    OnEndPointChanged();
                    OnPropertyChanged("EndPoint");
                } // If.
            } // Set.
        } // EndPoint.

        public bool NegativeSweep
        {
            get { return bNegativeSweep; } // Get.
            set
            {
                // Setting the flag to its current value does nothing, so loading "False" into a
                // fresh component raises no events.
                if (bNegativeSweep != value)
                {
                    bNegativeSweep = value;
                    OnNegativeSweepChanged();
                    OnPropertyChanged("NegativeSweep");
                } // If.
            } // Set.
        } // NegativeSweep.
        #endregion

        #region ARadiusComponent Members
        public override RadiusComponentTypes RadiusComponentType
        {
            get
            {
                return RadiusComponentTypes.LastPointRadiusEndPointRadiusComponent;
            } // Get.
        } // RadiusComponentType.
        #endregion

        #region IEDMLPersistable Members
        /// <summary>
        /// Loads in two stages: base data from the parent element, then this class's attribute and
        /// child elements, but only if SourceNode is named LastPointRadiusEndPointRadiusComponent;
        /// with any other name only the base stage runs. Members absent from the XML keep their
        /// current values.
        /// </summary>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Always load base class information.
            if (SourceNode.ParentNode != null && SourceNode.ParentNode.NodeType == XmlNodeType.Element)
            {
                // The base element's data lives in the parent because GenerateTELDATOR appends
                // this element under the base output's deepest child.
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            } // If.

            // If this is the node used for this class, then load specific members.
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                // Attribute loop.
                foreach (XmlAttribute SourceAttribute in SourceNode.Attributes)
                {
                    // State.
                    switch (SourceAttribute.Name)
                    {
                        case "NegativeSweep":
                            // Boolean.Parse accepts only "True" or "False", ignoring case and
                            // surrounding spaces, and throws on anything else. GenerateTELDATOR writes
                            // bool.ToString(), which round-trips.
                            this.NegativeSweep = Boolean.Parse(SourceAttribute.Value);
                            break;
                    } // Switch.
                } // Attribute loop.

                // Element Loop.
                foreach (XmlElement SourceElement in SourceNode.ChildNodes)
                {
                    // State.
                    switch (SourceElement.Name)
                    {
                        // The foreach casts every child of SourceNode to XmlElement, so
                        // non-element children such as comments would throw; each wrapper's
                        // FirstChild must be the element holding the value, and names other than
                        // Radius and EndPoint are ignored.
                        case "Radius":
                            this.Radius = AValue.GetFromTELDATOR((XmlElement)SourceElement.FirstChild);
                            break;
                        case "EndPoint":
                            // A new point is created first because oEndPoint may still be null;
                            // the setter can therefore raise EndPointChanged before
                            // LoadFromTELDATOR has filled the point in.
                            this.EndPoint = new TwoDimensionalPoint();
                            this.EndPoint.LoadFromTELDATOR((XmlElement)SourceElement.FirstChild);
                            break;
                    } // Switch.
                } // Element Loop.
            } // If.
        } // LoadFromTELDATOR.

        /// <summary>
        /// Returns the base class's node, not the element added here, so callers receive the top of
        /// the nested structure.
        /// </summary>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Base generation.
            XmlElement SourceNode = base.GenerateTELDATOR(ParentDocument, ParentNode);

            // If this node was created, add our class-specific information.
            XmlElement DestinationNode = ParentDocument.CreateElement(TELDATORRootNodeName);
            // Nesting under the deepest child of the base output is what lets LoadFromTELDATOR
            // find the base data in this element's parent.
            CoreRoutines.GetDeepestChild(SourceNode).AppendChild(DestinationNode);

            // Add elements.
            DestinationNode.SetAttribute("NegativeSweep", NegativeSweep.ToString());

            // Radius.
            if (Radius != null)
            {
                // Each member gets a named wrapper element whose first child LoadFromTELDATOR
                // reads; a null Radius writes nothing, so it stays unset on reload.
                DestinationNode.AppendChild(ParentDocument.CreateElement("Radius"));
                DestinationNode.LastChild.AppendChild(Radius.GenerateTELDATOR(ParentDocument, DestinationNode.LastChild));
            } // If.

            // End point.
            if (EndPoint != null)
            {
                // The point's XML is generated with the wrapper as its parent node and then
                // appended inside it.
                DestinationNode.AppendChild(ParentDocument.CreateElement("EndPoint"));
                DestinationNode.LastChild.AppendChild(EndPoint.GenerateTELDATOR(ParentDocument, DestinationNode.LastChild));
            } // If.

            // Return node.
            return SourceNode;
        } // GenerateTELDATOR.

        /// <summary>
        /// Appends one creation expression after whatever the base returns. Arguments are added
        /// only when both Radius and EndPoint are set, in the order start point, end point, radius,
        /// NegativeSweep; otherwise the expression carries no arguments. The start point is the
        /// EndPoint of this.Components indexed by a property reference named Count - 1 on
        /// this.Components.
        /// </summary>
        public override CodeExpressionCollection GenerateExpression()
        {
            // Create collection.
            CodeExpressionCollection NewCollection = base.GenerateExpression();

            // Create object rep.
            CodeObjectCreateExpression RadiusComponentObject = new CodeObjectCreateExpression(typeof(WeltaRia.PKLibrary.RadiusComponent));

            // If we have radius and end point.
            if (Radius != null && EndPoint != null)
            {
                // Set start of arc as end point of previous point.
                RadiusComponentObject.Parameters.Add
                    (new CodePropertyReferenceExpression
                    (new CodeArrayIndexerExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"),
                    new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"), "Count - 1")), "EndPoint"));

                // End point.
                RadiusComponentObject.Parameters.Add(EndPoint.GeneratePointCreationExpression());

                // Radius.
                RadiusComponentObject.Parameters.Add(Radius.GenerateExpression());

                // Negative sweep.
                RadiusComponentObject.Parameters.Add(new CodePrimitiveExpression(this.NegativeSweep));
            } // If.

            // Add.
            NewCollection.Add((CodeExpression)RadiusComponentObject);

            // Return.
            return NewCollection;
        } // GenerateExpression.

        /// <summary>
        /// Skips Radius or EndPoint when null, as GenerateExpression tolerates them being null.
        /// </summary>
        public override CodeStatementCollection GeneratePreStatements()
        {
            // Create collection.
            CodeStatementCollection NewCollection = base.GeneratePreStatements();

            // Add.
            if (Radius != null) { NewCollection.AddRange(Radius.GeneratePreStatements()); }
            // Pre statements follow the base class's, with Radius's before EndPoint's.
            if (EndPoint != null) { NewCollection.AddRange(EndPoint.GeneratePreStatements()); }

            // Return.
            return NewCollection;
        } // GeneratePreStatements.

        /// <summary>
        /// Starts from an empty collection rather than from base output, so only member post
        /// statements are returned, Radius first.
        /// </summary>
        public override CodeStatementCollection GeneratePostStatements()
        {
            // Create collection.
            CodeStatementCollection NewCollection = new CodeStatementCollection();

            // Add.
            if (Radius != null) { NewCollection.AddRange(Radius.GeneratePostStatements()); }
            if (EndPoint != null) { NewCollection.AddRange(EndPoint.GeneratePostStatements()); }

            // Return.
            return NewCollection;
        } // GeneratePostStatements.

        /// <summary>
        /// Member checks run only when the base check passes, and all of them run even after one
        /// fails, each with the same ref message. Null members are skipped and count as valid.
        /// </summary>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool Result = true;

            // First base check.
            if (base.IsElementValid(ref ValidationErrorMessage))
            {
                // Radius.
                if (Radius != null && !Radius.IsElementValid(ref ValidationErrorMessage)) { Result = false; }

                // End point.
                if (EndPoint != null && !EndPoint.IsElementValid(ref ValidationErrorMessage)) { Result = false; }
            } // If.
            else
            {
                // Error encountered.
                Result = false;
            } // Else.

            // Return result.
            return Result;
        } // IsElementValid.
        #endregion

        #region ICloneable Members
        public override object Clone()
        {
            // Create object and copy values.
            LastPointRadiusEndPointRadiusComponent Clone = new LastPointRadiusEndPointRadiusComponent();
            // Copy does the work, so the clone shares its Radius and EndPoint objects with this
            // component.
            Clone.Copy(this);

            // Return clone.
            return Clone;
        } // Clone.
        #endregion
        #region IDeepCloneable Members
        public override object DeepClone()
        {
            // Create object a copy values.
            LastPointRadiusEndPointRadiusComponent Clone = new LastPointRadiusEndPointRadiusComponent();
            // DeepCopy gives the clone its own clones of Radius and EndPoint where they are set.
            Clone.DeepCopy(this);

            // Return clone.
            return Clone;
        } // DeepClone.
        #endregion
        #region ICopy Members
        /// <summary>
        /// Fields are set directly, so no change events or OnPropertyChanged are raised; the Radius
        /// and EndPoint objects end up shared with the source. The cast here throws
        /// InvalidCastException for a source of another type.
        /// </summary>
        public override void Copy(object SourceObject)
        {
            // Base copy.
            base.Copy(SourceObject);

            // Cast.
            LastPointRadiusEndPointRadiusComponent SourceRef = (LastPointRadiusEndPointRadiusComponent)SourceObject;

            // Right now, for efficiency we do not deep copy the member file.
            this.oRadius = SourceRef.oRadius;
            this.oEndPoint = SourceRef.oEndPoint;
            this.bNegativeSweep = SourceRef.bNegativeSweep;
        } // Copy.
        #endregion
        #region ICopyable Members
        public override void DeepCopy(object SourceObject)
        {
            // Base copy.
            base.DeepCopy(SourceObject);

            // Cast.
            LastPointRadiusEndPointRadiusComponent SourceRef = (LastPointRadiusEndPointRadiusComponent)SourceObject;

            // Deep copy all members.
            if (SourceRef.oRadius != null)
            {
                // A null source member leaves this member as it was rather than clearing it; on a
                // fresh DeepClone target the member is already null.
                this.oRadius = (AValue)SourceRef.oRadius.DeepClone();
            } // If.
            if (SourceRef.oEndPoint != null)
            {
                this.oEndPoint = (TwoDimensionalPoint)SourceRef.oEndPoint.DeepClone();
            } // If.
            // The bool is a value type, so plain assignment is enough for the deep copy.
            this.bNegativeSweep = SourceRef.bNegativeSweep;
        } // DeepCopy.
        #endregion
    } // LastPointRadiusEndPointRadiusComponent.
} // ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent

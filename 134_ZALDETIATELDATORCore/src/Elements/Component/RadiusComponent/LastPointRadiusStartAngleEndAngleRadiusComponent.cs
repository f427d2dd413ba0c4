/*
 * Models an arc that starts where the previous component ends, defined by a radius, a start angle
 * and an end angle, all held as AValue objects. It persists through XML nested under the base
 * class's output, emits a RadiusComponent creation expression, and collects pre and post
 * statements and validation from the values that are set. Setters raise a per-property event and
 * OnPropertyChanged only on a change. Copy shares the three values with the source; DeepCopy
 * clones them.
 */
using System;
using System.Xml;
using System.CodeDom;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORCore.Elements.Point;

namespace ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent
{
    public class LastPointRadiusStartAngleEndAngleRadiusComponent : ARadiusComponent
    {
        #region XML Constants
        // Root node name.
        public const string TELDATORRootNodeName = "LastPointRadiusStartAngleEndAngleRadiusComponent";
        #endregion

        #region Members & Objects
        // Radius.
        private AValue oRadius;
        /// <summary>
        /// Raised by the Radius setter after the field changes and before OnPropertyChanged.
        /// </summary>
        public event System.EventHandler RadiusChanged;

        // Start angle.
        private AValue oStartAngle;
        public event System.EventHandler StartAngleChanged;

        // End angle.
        private AValue oEndAngle;
        /// <summary>
        /// All three events are raised only from their setters, so Copy and DeepCopy, which write
        /// the fields directly, never raise them.
        /// </summary>
        public event System.EventHandler EndAngleChanged;
        #endregion
        #region Mem Var Methods

        /// <summary>
        /// Does nothing when no handler is attached; otherwise passes this component and a new
        /// EventArgs.
        /// </summary>
        protected virtual void OnRadiusChanged() { if (RadiusChanged != null) RadiusChanged(this, new EventArgs()); }
        protected virtual void OnStartAngleChanged() { if (StartAngleChanged != null) StartAngleChanged(this, new EventArgs()); }
        protected virtual void OnEndAngleChanged() { if (EndAngleChanged != null) EndAngleChanged(this, new EventArgs()); }

        #endregion

        /// <summary>
        /// All three values start null, so until each is set GenerateExpression produces a creation
        /// expression without arguments.
        /// </summary>
        public LastPointRadiusStartAngleEndAngleRadiusComponent()
        {
        } // LastPointRadiusStartAngleEndAngleRadiusComponent.

        #region Properties

        public AValue Radius
        {
            get { return oRadius; } // Get.
            set
            {
                // Reassigning the value already held raises no events.
                if (oRadius != value)
                {
                    oRadius = value;
                    OnRadiusChanged();
                    OnPropertyChanged("Radius");
                } // If.
            } // Set.
        } // Radius.

        public AValue StartAngle
        {
            get { return oStartAngle; } // Get.
            set
            {
                // A null start angle is accepted here; code generation then omits every argument.
                if (oStartAngle != value)
                {
                    oStartAngle = value;
                    OnStartAngleChanged();
                    OnPropertyChanged("StartAngle");
                } // If.
            } // Set.
        } // StartAngle.

        public AValue EndAngle
        {
            get { return oEndAngle; } // Get.
            set
            {
                // Same change check as the other setters; EndAngleChanged fires before the general
                // property notification.
                if (oEndAngle != value)
                {
                    oEndAngle = value;
                    OnEndAngleChanged();
                    OnPropertyChanged("EndAngle");
                } // If.
            } // Set.
        } // EndAngle.
        #endregion

        #region ARadiusComponent Members
        /// <summary>
        /// The returned enum value is fixed and does not depend on which members are set.
        /// </summary>
        public override RadiusComponentTypes RadiusComponentType
        {
            get
            {
                return RadiusComponentTypes.LastPointRadiusStartAngleEndAngleRadiusComponent;
            } // Get.
        } // RadiusComponentType.
        #endregion

        #region IEDMLPersistable Members
        /// <summary>
        /// The parent of SourceNode holds the base element's data, matching the nesting
        /// GenerateTELDATOR writes.
        /// </summary>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Always load base class information.
            if (SourceNode.ParentNode != null && SourceNode.ParentNode.NodeType == XmlNodeType.Element)
            {
                // Base data is loaded even when SourceNode's name does not match, as long as the
                // parent is an element.
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            } // If.

            // If this is the node used for this class, then load specific members.
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                // Element Loop.
                foreach (XmlElement SourceElement in SourceNode.ChildNodes)
                {
                    // State.
                    switch (SourceElement.Name)
                    {
                        // The foreach casts each child to XmlElement, so SourceNode must contain
                        // only element children; each wrapper's FirstChild is passed to
                        // AValue.GetFromTELDATOR and the result replaces the current value.
                        case "Radius":
                            this.Radius = AValue.GetFromTELDATOR((XmlElement)SourceElement.FirstChild);
                            break;
                        // Unknown child names are ignored, and absent ones leave the current value
                        // in place.
                        case "StartAngle":
                            this.StartAngle = AValue.GetFromTELDATOR((XmlElement)SourceElement.FirstChild);
                            break;
                        case "EndAngle":
                            this.EndAngle = AValue.GetFromTELDATOR((XmlElement)SourceElement.FirstChild);
                            break;
                    } // Switch.
                } // Element Loop.
            } // If.
        } // LoadFromTELDATOR.

        /// <summary>
        /// Returns the base output node, with this class's element appended under its deepest child
        /// and the three values wrapped in named child elements.
        /// </summary>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Base generation.
            XmlElement SourceNode = base.GenerateTELDATOR(ParentDocument, ParentNode);

            // If this node was created, add our class-specific information.
            XmlElement DestinationNode = ParentDocument.CreateElement(TELDATORRootNodeName);
            // Without this nesting, LoadFromTELDATOR would not find the base data in the parent of
            // this element.
            CoreRoutines.GetDeepestChild(SourceNode).AppendChild(DestinationNode);

            // Radius.
            if (Radius != null)
            {
                // A null value writes no wrapper, so after reloading that value keeps whatever the
                // loading object already held.
                DestinationNode.AppendChild(ParentDocument.CreateElement("Radius"));
                DestinationNode.LastChild.AppendChild(Radius.GenerateTELDATOR(ParentDocument, DestinationNode.LastChild));
            } // If.

            // Start Angle.
            if (StartAngle != null)
            {
                // The value generates its XML with the wrapper as its parent and is appended
                // inside it.
                DestinationNode.AppendChild(ParentDocument.CreateElement("StartAngle"));
                DestinationNode.LastChild.AppendChild(StartAngle.GenerateTELDATOR(ParentDocument, DestinationNode.LastChild));
            } // If.

            // End Angle.
            if (EndAngle != null)
            {
                // End angle is written last; the load switch does not depend on element order.
                DestinationNode.AppendChild(ParentDocument.CreateElement("EndAngle"));
                DestinationNode.LastChild.AppendChild(EndAngle.GenerateTELDATOR(ParentDocument, DestinationNode.LastChild));
            } // If.

            // Return node.
            return SourceNode;
        } // GenerateTELDATOR.

        /// <summary>
        /// Appends one creation expression to the base output. When all three values are set, the
        /// arguments are, in order, the previous component's end point, start angle, end angle and
        /// radius; if any is null, the expression is added with no arguments at all. The start
        /// point is this.Components indexed by a property reference named Count - 1 on
        /// this.Components, then its EndPoint.
        /// </summary>
        public override CodeExpressionCollection GenerateExpression()
        {
            // Create collection.
            CodeExpressionCollection NewCollection = base.GenerateExpression();

            // Create object rep.
            CodeObjectCreateExpression RadiusComponentObject = new CodeObjectCreateExpression(typeof(WeltaRia.PKLibrary.RadiusComponent));

            // Start with prev point's end point.
            if (Radius != null && StartAngle != null && EndAngle != null)
            {
                // Set start of arc as end point of previous point.
                RadiusComponentObject.Parameters.Add
                    (new CodePropertyReferenceExpression
                    (new CodeArrayIndexerExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"),
                    new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"), "Count - 1")), "EndPoint"));

                // Start angle.
                RadiusComponentObject.Parameters.Add(StartAngle.GenerateExpression());

                // End angle.
                RadiusComponentObject.Parameters.Add(EndAngle.GenerateExpression());

                // Radius.
                RadiusComponentObject.Parameters.Add(Radius.GenerateExpression());
            } // If.

            // Add.
            NewCollection.Add((CodeExpression)RadiusComponentObject);

            // Return.
            return NewCollection;
        } // GenerateExpression.

        /// <summary>
        /// Skips any of the three values that is null, as GenerateExpression tolerates them being null.
        /// </summary>
        public override CodeStatementCollection GeneratePreStatements()
        {
            // Create collection.
            CodeStatementCollection NewCollection = base.GeneratePreStatements();

            // Add.
            if (Radius != null) { NewCollection.AddRange(Radius.GeneratePreStatements()); }
            // Order matches the null checks above: radius, start angle, end angle, all after the
            // base statements.
            if (StartAngle != null) { NewCollection.AddRange(StartAngle.GeneratePreStatements()); }
            if (EndAngle != null) { NewCollection.AddRange(EndAngle.GeneratePreStatements()); }

            // Return.
            return NewCollection;
        } // GeneratePreStatements.

        /// <summary>
        /// Begins with an empty collection instead of base output, so only the values' own post
        /// statements are returned.
        /// </summary>
        public override CodeStatementCollection GeneratePostStatements()
        {
            // Create collection.
            CodeStatementCollection NewCollection = new CodeStatementCollection();

            // Add.
            if (Radius != null) { NewCollection.AddRange(Radius.GeneratePostStatements()); }
            if (StartAngle != null) { NewCollection.AddRange(StartAngle.GeneratePostStatements()); }
            if (EndAngle != null) { NewCollection.AddRange(EndAngle.GeneratePostStatements()); }

            // Return.
            return NewCollection;
        } // GeneratePostStatements.

        /// <summary>
        /// Member checks run only if the base passes; a failing value does not stop the later
        /// checks, which share the same ref message. Null values count as valid.
        /// </summary>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool Result = true;

            // First base check.
            if (base.IsElementValid(ref ValidationErrorMessage))
            {
                // Radius.
                if (Radius != null && !Radius.IsElementValid(ref ValidationErrorMessage)) { Result = false; }

                // Start angle.
                if (StartAngle != null && !StartAngle.IsElementValid(ref ValidationErrorMessage)) { Result = false; }

                // End angle.
                if (EndAngle != null && !EndAngle.IsElementValid(ref ValidationErrorMessage)) { Result = false; }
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
            LastPointRadiusStartAngleEndAngleRadiusComponent Clone = new LastPointRadiusStartAngleEndAngleRadiusComponent();
            // Copy assigns the fields, so the clone shares its three value objects with this
            // component.
            Clone.Copy(this);

            // Return clone.
            return Clone;
        } // Clone.
        #endregion
        #region IDeepCloneable Members
        public override object DeepClone()
        {
            // Create object and copy values.
            LastPointRadiusStartAngleEndAngleRadiusComponent Clone = new LastPointRadiusStartAngleEndAngleRadiusComponent();
            // DeepCopy gives the clone its own clones of each non-null value.
            Clone.DeepCopy(this);

            // Return clone.
            return Clone;
        } // DeepClone.
        #endregion
        #region ICopy Members
        /// <summary>
        /// Fields are assigned directly, so no change events fire; the cast throws
        /// InvalidCastException for a source of another type.
        /// </summary>
        public override void Copy(object SourceObject)
        {
            // Base copy.
            base.Copy(SourceObject);

            // Cast.
            LastPointRadiusStartAngleEndAngleRadiusComponent SourceRef = (LastPointRadiusStartAngleEndAngleRadiusComponent)SourceObject;

            // Shallow copy all members.
            this.oRadius = SourceRef.oRadius;
            this.oStartAngle = SourceRef.oStartAngle;
            this.oEndAngle = SourceRef.oEndAngle;
        } // Copy.
        #endregion
        #region ICopyable Members
        public override void DeepCopy(object SourceObject)
        {
            // Base copy.
            base.DeepCopy(SourceObject);

            // Cast.
            LastPointRadiusStartAngleEndAngleRadiusComponent SourceRef = (LastPointRadiusStartAngleEndAngleRadiusComponent)SourceObject;

            // Deep copy all members.
            if (SourceRef.oRadius != null)
            {
                // A null source value leaves the target's value unchanged; a fresh DeepClone
                // target already holds null.
                this.oRadius = (AValue)SourceRef.oRadius.DeepClone();
            } // If.
            if (SourceRef.oStartAngle != null)
            {
                this.oStartAngle = (AValue)SourceRef.oStartAngle.DeepClone();
            } // If.
            if (SourceRef.oEndAngle != null)
            {
                this.oEndAngle = (AValue)SourceRef.oEndAngle.DeepClone();
            } // If.
        } // DeepCopy.
        #endregion
    } // LastPointRadiusStartAngleEndAngleRadiusComponent.
} // ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent

using System;
using System.Xml;
using System.CodeDom;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORCore.Elements.Point;

namespace ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent
{
    /// <summary>
    /// Arc element given by a center point, a radius and start and end angles. The center point is
    /// never null after construction unless a caller sets it so; the three values start null.
    /// </summary>
    public class CenterPointRadiusStartEndRadiusComponentRadiusComponent : ARadiusComponent
    {
        #region XML Constants
        // Root node name.
        public const string TELDATORRootNodeName = "CenterPointRadiusStartEndRadiusComponentRadiusComponent";
        #endregion

        #region Members & Objects
        /// <summary>
        /// Created up front so LoadFromTELDATOR can load into it in place instead of replacing it.
        /// </summary>
        private TwoDimensionalPoint oCenterPoint = new TwoDimensionalPoint();

        private AValue oRadius;
        private AValue oStartAngle;
        private AValue oEndAngle;
        #endregion

        public CenterPointRadiusStartEndRadiusComponentRadiusComponent()
        {
        } // CenterPointRadiusStartEndRadiusComponentRadiusComponent.

        /// <summary>
        /// Keeps the caller's point by reference; later edits to that point show up here.
        /// </summary>
        public CenterPointRadiusStartEndRadiusComponentRadiusComponent(TwoDimensionalPoint NewCenterPoint) :
            this()
        {
            oCenterPoint = NewCenterPoint;
        } // CenterPointRadiusStartEndRadiusComponentRadiusComponent.

        public CenterPointRadiusStartEndRadiusComponentRadiusComponent
            (TwoDimensionalPoint NewCenterPoint, AValue NewRadius, AValue NewStartAngle, AValue NewEndAngle)
            : this(NewCenterPoint)
        {
            oRadius = NewRadius;
            oStartAngle = NewStartAngle;
            oEndAngle = NewEndAngle;
        } // CenterPointRadiusStartEndRadiusComponentRadiusComponent.

        #region Properties

        public TwoDimensionalPoint CenterPoint
        {
            get
            {
                return oCenterPoint;
            } // Get.
            set
            {
                oCenterPoint = value;
                // Setters raise the change notice on every assignment, even when the value is the
                // same.
                OnPropertyChanged("CenterPoint");
            } // Set.
        } // CenterPoint.

        public AValue Radius
        {
            get
            {
                return oRadius;
            } // Get.
            set
            {
                oRadius = value;
                OnPropertyChanged("Radius");
            } // Set.
        } // Radius.

        public AValue StartAngle
        {
            get
            {
                return oStartAngle;
            } // Get.
            set
            {
                oStartAngle = value;
                OnPropertyChanged("StartAngle");
            } // Set.
        } // StartAngle.

        public AValue EndAngle
        {
            get
            {
                return oEndAngle;
            } // Get.
            set
            {
                oEndAngle = value;
                OnPropertyChanged("EndAngle");
            } // Set.
        } // EndAngle.        
        #endregion

        #region ARadiusComponent Members
        public override RadiusComponentTypes RadiusComponentType
        {
            get
            {
                return RadiusComponentTypes.CenterPointRadiusStartEndRadiusComponent;
            } // Get.
        } // RadiusComponentType.
        #endregion

        #region IEDMLPersistable Members
        /// <summary>
        /// Base data is read from the parent of SourceNode, because GenerateTELDATOR nests this class's
        /// element inside the base element's deepest child.
        /// </summary>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Always load base class information.
            if (SourceNode.ParentNode != null && SourceNode.ParentNode.NodeType == XmlNodeType.Element)
            {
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
                        case "CenterPoint":
                            // Loads into the existing center point rather than a new one, so a
                            // point shared through Copy is changed for every holder. Throws if
                            // CenterPoint was set to null.
                            this.CenterPoint.LoadFromTELDATOR((XmlElement)SourceElement.FirstChild);
                            break;
                        case "Radius":
                            // FirstChild is cast to XmlElement; an empty or text-only child either
                            // passes null on or fails the cast.
                            this.Radius = AValue.GetFromTELDATOR((XmlElement)SourceElement.FirstChild);
                            break;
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

        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Base generation.
            XmlElement SourceNode = base.GenerateTELDATOR(ParentDocument, ParentNode);

            // If this node was created, add our class-specific information.
            XmlElement DestinationNode = ParentDocument.CreateElement(TELDATORRootNodeName);
            // Appending under the deepest child keeps this element inside whatever nesting the
            // base generation built, matching what LoadFromTELDATOR expects.
            CoreRoutines.GetDeepestChild(SourceNode).AppendChild(DestinationNode);

            // Center Point.
            if (CenterPoint != null)
            {
                DestinationNode.AppendChild(ParentDocument.CreateElement("CenterPoint"));
                // Each member is wrapped in a named element so LoadFromTELDATOR can pick it by name
                // and read its FirstChild.
                DestinationNode.LastChild.AppendChild(CenterPoint.GenerateTELDATOR(ParentDocument, DestinationNode.LastChild));
            } // If.

            // Radius.
            if (Radius != null)
            {
                DestinationNode.AppendChild(ParentDocument.CreateElement("Radius"));
                DestinationNode.LastChild.AppendChild(Radius.GenerateTELDATOR(ParentDocument, DestinationNode.LastChild));
            } // If.

            // Start Angle.
            if (StartAngle != null)
            {
                DestinationNode.AppendChild(ParentDocument.CreateElement("StartAngle"));
                DestinationNode.LastChild.AppendChild(StartAngle.GenerateTELDATOR(ParentDocument, DestinationNode.LastChild));
            } // If.

            // End Angle.
            if (EndAngle != null)
            {
                DestinationNode.AppendChild(ParentDocument.CreateElement("EndAngle"));
                DestinationNode.LastChild.AppendChild(EndAngle.GenerateTELDATOR(ParentDocument, DestinationNode.LastChild));
            } // If.

            // Return node.
            return SourceNode;
        } // GenerateTELDATOR.

        /// <summary>
        /// Emits a constructor call whose arguments are radius, center point, start angle, end
        /// angle, in that order. A null value is skipped, which shifts the later arguments and
        /// changes which constructor overload the emitted code binds to.
        /// </summary>
        public override CodeExpressionCollection GenerateExpression()
        {
            // Create collection.
            CodeExpressionCollection NewCollection = base.GenerateExpression();

            // Create object rep.
            CodeObjectCreateExpression RadiusComponentObject = new CodeObjectCreateExpression(typeof(WeltaRia.PKLibrary.RadiusComponent));

            // Radius.
            if (Radius != null)
            {
                // Radius comes first here even though the center point is first in the XML.
                RadiusComponentObject.Parameters.Add(Radius.GenerateExpression());
            } // If.

            // Center point.
            RadiusComponentObject.Parameters.Add(CenterPoint.GeneratePointCreationExpression());

            // Start angle.
            if (StartAngle != null)
            {
                RadiusComponentObject.Parameters.Add(StartAngle.GenerateExpression());
            } // If.

            // End angle.
            if (EndAngle != null)
            {
                RadiusComponentObject.Parameters.Add(EndAngle.GenerateExpression());
            } // If.

            // Add.
            NewCollection.Add(RadiusComponentObject);

            // Return.
            return NewCollection;
        } // GenerateExpression.

        /// <summary>
        /// Pre and post statements are gathered from every member that is set; the center point
        /// must be set before code generation.
        /// </summary>
        public override CodeStatementCollection GeneratePreStatements()
        {
            // Create collection.
            CodeStatementCollection NewCollection = base.GeneratePreStatements();

            // Add.
            NewCollection.AddRange(CenterPoint.GeneratePreStatements());
            if (Radius != null) { NewCollection.AddRange(Radius.GeneratePreStatements()); }
            if (StartAngle != null) { NewCollection.AddRange(StartAngle.GeneratePreStatements()); }
            if (EndAngle != null) { NewCollection.AddRange(EndAngle.GeneratePreStatements()); }

            // Return.
            return NewCollection;
        } // GeneratePreStatements.

        /// <summary>
        /// Unlike GeneratePreStatements, this starts from an empty collection and does not include
        /// base post statements.
        /// </summary>
        public override CodeStatementCollection GeneratePostStatements()
        {
            // Create collection.
            CodeStatementCollection NewCollection = new CodeStatementCollection();

            // Add.
            NewCollection.AddRange(CenterPoint.GeneratePostStatements());
            if (Radius != null) { NewCollection.AddRange(Radius.GeneratePostStatements()); }
            if (StartAngle != null) { NewCollection.AddRange(StartAngle.GeneratePostStatements()); }
            if (EndAngle != null) { NewCollection.AddRange(EndAngle.GeneratePostStatements()); }

            // Return.
            return NewCollection;
        } // GeneratePostStatements.

        /// <summary>
        /// Member checks run only if the base check passes. Every member is still checked after one
        /// fails, so ValidationErrorMessage holds the last failing member's text. Null members
        /// count as valid.
        /// </summary>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool Result = true;

            // First base check.
            if (base.IsElementValid(ref ValidationErrorMessage))
            {
                // Center point.
                if (CenterPoint != null && !CenterPoint.IsElementValid(ref ValidationErrorMessage)) { Result = false; }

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
            CenterPointRadiusStartEndRadiusComponentRadiusComponent Clone = new CenterPointRadiusStartEndRadiusComponentRadiusComponent();
            // Copy shares member objects with the source, so the clone and the original edit the
            // same point and values.
            Clone.Copy(this);

            // Return clone.
            return Clone;
        } // Clone.
        #endregion
        #region IDeepCloneable Members
        public override object DeepClone()
        {
            // Create object a copy values.
            CenterPointRadiusStartEndRadiusComponentRadiusComponent Clone = new CenterPointRadiusStartEndRadiusComponentRadiusComponent();
            Clone.DeepCopy(this);

            // Return clone.
            return Clone;
        } // DeepClone.
        #endregion
        #region ICopy Members
        /// <summary>
        /// Assigns the fields directly, so no change notices are raised. Throws
        /// InvalidCastException for any other source type.
        /// </summary>
        public override void Copy(object SourceObject)
        {
            // Base copy.
            base.Copy(SourceObject);

            // Cast.
            CenterPointRadiusStartEndRadiusComponentRadiusComponent SourceRef = (CenterPointRadiusStartEndRadiusComponentRadiusComponent)SourceObject;

            // Right now, for efficiency we do not deep copy the member file.
            this.oCenterPoint = SourceRef.oCenterPoint;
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
            CenterPointRadiusStartEndRadiusComponentRadiusComponent SourceRef = (CenterPointRadiusStartEndRadiusComponentRadiusComponent)SourceObject;

            // Deep copy all members.
            if (SourceRef.oCenterPoint != null)
            {
                // A null source member leaves this object's own value unchanged instead of
                // clearing it, so the result is a faithful copy only on a fresh instance.
                this.oCenterPoint = (TwoDimensionalPoint)SourceRef.oCenterPoint.DeepClone();
            } // If.
            if (SourceRef.oRadius != null)
            {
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
    } // CenterPointRadiusStartEndRadiusComponentRadiusComponent.
} // ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent

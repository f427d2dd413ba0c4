/*
 * Models a line with no start point of its own: it keeps a length and an angle, and in generated
 * code takes its start from the EndPoint of the last entry in the generated object's Components
 * list. Its XML node sits under the LineComponent node and has Length and Angle children, each
 * wrapping a value node. Loading reads these back and climbs to the parent nodes for the inherited
 * attributes. The same two values feed the XML, pre-statements, post-statements, expression and
 * validation, always Length before Angle.
 */
using System;
using System.CodeDom;
using System.Xml;

using ZALDETIA.TELDATORCore.Elements.Value;

namespace ZALDETIA.TELDATORCore.Elements.Component.LineComponent
{
    /// <summary>
    /// A line that starts at the end point of the model's previous component and runs for its
    /// Length at its Angle (the DXF import chains its lines so).
    /// </summary>
    public class LastPointLengthAngleLineComponent : ALineComponent
    {
        public new const string TELDATORRootNodeName = "LastPointLengthAngleLineComponent";

        /// <summary>
        /// These are null after the parameterless constructor until they are set or loaded. XML
        /// writing and validation skip a null value; code generation needs both to be set.
        /// </summary>
        private AValue oLength;
        private AValue oAngle;

        public LastPointLengthAngleLineComponent()
        {
        }

        public LastPointLengthAngleLineComponent(AValue NewLength, AValue NewAngle) : this()
        {
            oLength = NewLength;
            oAngle = NewAngle;
        }

        public AValue Length
        {
            get { return oLength; }
            // Raises PropertyChanged on every assignment, even of the same object, unlike the ID
            // setter.
            set
            {
                oLength = value;
                OnPropertyChanged("Length");
            }
        }

        public AValue Angle
        {
            get { return oAngle; }
            set
            {
                oAngle = value;
                OnPropertyChanged("Angle");
            }
        }

        public override LineComponentTypes LineComponentType { get { return LineComponentTypes.LastPointLengthAngle; } }

        public override object Clone()
        {
            // Clone uses the shallow Copy, so the clone shares the Length and Angle objects with
            // this one, and an edit to either value object shows in both; DeepClone gives
            // independent copies.
            LastPointLengthAngleLineComponent oNewComponent = new LastPointLengthAngleLineComponent();
            oNewComponent.Copy(this);
            return oNewComponent;
        }

        public override object DeepClone()
        {
            LastPointLengthAngleLineComponent oNewComponent = new LastPointLengthAngleLineComponent();
            oNewComponent.DeepCopy(this);
            return oNewComponent;
        }

        public override void Copy(object SourceObject)
        {
            base.Copy(SourceObject);
            LastPointLengthAngleLineComponent oSource = (LastPointLengthAngleLineComponent)SourceObject;
            oLength = oSource.oLength;
            oAngle = oSource.oAngle;
        }

        public override void DeepCopy(object SourceObject)
        {
            base.DeepCopy(SourceObject);
            LastPointLengthAngleLineComponent oSource = (LastPointLengthAngleLineComponent)SourceObject;
            // A null value stays null instead of being cloned.
            oLength = oSource.oLength == null ? null : (AValue)oSource.oLength.DeepClone();
            oAngle = oSource.oAngle == null ? null : (AValue)oSource.oAngle.DeepClone();
        }

        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Climbs to the LineComponent node so the base levels can read the Component
            // attributes.
            if (SourceNode.ParentNode != null && SourceNode.ParentNode is XmlElement)
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);

            if (SourceNode.Name == TELDATORRootNodeName)
            {
                // A child named anything other than Length or Angle is skipped, and a missing one
                // leaves that value as it was. Each child's first child is the value node handed
                // to AValue.GetFromTELDATOR.
                foreach (XmlElement oElement in SourceNode.ChildNodes)
                {
                    switch (oElement.Name)
                    {
                        case "Length":
                            Length = AValue.GetFromTELDATOR((XmlElement)oElement.FirstChild);
                            break;
                        case "Angle":
                            Angle = AValue.GetFromTELDATOR((XmlElement)oElement.FirstChild);
                            break;
                    }
                }
            }
        }

        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            XmlElement oXmlElement = base.GenerateTELDATOR(ParentDocument, ParentNode);

            XmlElement oRootNode = ParentDocument.CreateElement(TELDATORRootNodeName);
            // The node is appended under the deepest node the bases built. Length and Angle go
            // under it only when set, so a null value is left out and is still null after
            // reloading.
            CoreRoutines.GetDeepestChild(oXmlElement).AppendChild(oRootNode);

            if (Length != null)
            {
                oRootNode.AppendChild(ParentDocument.CreateElement("Length"));
                oRootNode.LastChild.AppendChild(Length.GenerateTELDATOR(ParentDocument, oRootNode.LastChild));
            }
            if (Angle != null)
            {
                oRootNode.AppendChild(ParentDocument.CreateElement("Angle"));
                oRootNode.LastChild.AppendChild(Angle.GenerateTELDATOR(ParentDocument, oRootNode.LastChild));
            }
            return oXmlElement;
        }

        public override CodeStatementCollection GeneratePreStatements()
        {
            CodeStatementCollection oStatementCollection = base.GeneratePreStatements();
            // Length and Angle must be set here. Their statements follow whatever the base added,
            // with Length first.
            oStatementCollection.AddRange(Length.GeneratePreStatements());
            oStatementCollection.AddRange(Angle.GeneratePreStatements());
            return oStatementCollection;
        }

        public override CodeStatementCollection GeneratePostStatements()
        {
            CodeStatementCollection oStatementCollection = base.GeneratePostStatements();
            oStatementCollection.AddRange(Length.GeneratePostStatements());
            oStatementCollection.AddRange(Angle.GeneratePostStatements());
            return oStatementCollection;
        }

        /// <summary>
        /// new LineComponent(end point of the previous component, length, angle)
        /// </summary>
        public override CodeExpressionCollection GenerateExpression()
        {
            CodeExpressionCollection oExpressionCollection = base.GenerateExpression();

            // The first argument renders as this.Components[this.Components.Count - 1].EndPoint,
            // because the property name "Count - 1" is written out as given. With three entries in
            // Components it reads index 2, the last one.
            CodeObjectCreateExpression oCreateLineComponent = new CodeObjectCreateExpression(typeof(WeltaRia.PKLibrary.LineComponent));
            oCreateLineComponent.Parameters.Add(new CodePropertyReferenceExpression(
                new CodeArrayIndexerExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"),
                new CodePropertyReferenceExpression(new CodePropertyReferenceExpression(new CodeThisReferenceExpression(), "Components"), "Count - 1")), "EndPoint"));
            oCreateLineComponent.Parameters.Add(Length.GenerateExpression());
            oCreateLineComponent.Parameters.Add(Angle.GenerateExpression());
            oExpressionCollection.Add(oCreateLineComponent);

            return oExpressionCollection;
        }

        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool bIsValid = base.IsElementValid(ref ValidationErrorMessage);
            // Each value is checked even after an earlier failure, so all messages gather in
            // ValidationErrorMessage.
            if (Length != null && !Length.IsElementValid(ref ValidationErrorMessage))
                bIsValid = false;
            if (Angle != null && !Angle.IsElementValid(ref ValidationErrorMessage))
                bIsValid = false;
            return bIsValid;
        }
    }
}

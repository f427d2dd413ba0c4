using System;
using System.Collections.Generic;
using System.CodeDom;
using System.Xml;

using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORCore.Elements;
using WeltaRia.PKLibrary;
using static WeltaRia.PKLibrary.SharedLibrary;
using DorroTo.RenderControl.Primes;

namespace ZALDETIA.TELDATORCore.Elements.Component.LineComponent
{
    /// <summary>
    /// A line part given by a start point, a length and an angle. Length and Angle start as null,
    /// unlike StartPoint, which begins as a default point.
    /// </summary>
    public class StartPointLengthAngleLineComponent : ALineComponent
    {
        /// <summary>
        /// The TELDATORRootNodeName
        /// </summary>
        public const string TELDATORRootNodeName = "StartPointLengthAngleLineComponent";

        private TwoDimensionalPoint oStartPoint = new TwoDimensionalPoint();
        /// <summary>
        /// Null until set, whether by the constructor, the property or LoadFromTELDATOR.
        /// </summary>
        private AValue oLength;
        private AValue oAngle;

        public StartPointLengthAngleLineComponent()
        {
        }
        public StartPointLengthAngleLineComponent(TwoDimensionalPoint NewStartPoint, AValue NewLength, AValue NewAngle) : this()
        {
            // Arguments are kept by reference and no change notification is raised.
            oStartPoint = NewStartPoint;
            oLength = NewLength;
            oAngle = NewAngle;
        }

        /// <summary>
        /// Gets/Sets the StartPoint
        /// </summary>
        public TwoDimensionalPoint StartPoint
        {
            get { return oStartPoint; }
            set 
            { 
                oStartPoint = value;
                OnPropertyChanged("StartPoint");
            }
        }
        /// <summary>
        /// Gets/Sets the Length
        /// </summary>
        public AValue Length
        {
            get { return oLength; }
            set 
            { 
                oLength = value;
                OnPropertyChanged("Length");
            }
        }
        /// <summary>
        /// Gets/Sets the Angle
        /// </summary>
        public AValue Angle
        {
            get { return oAngle; }
            set 
            { 
                oAngle = value;
                OnPropertyChanged("Angle");
            }
        }
        /// <summary>
        /// Gets the <see cref="ZALDETIA.TELDATORCore.Elements.Component.LineComponent.LineComponentTypes"/> of this <see cref="LineComponent"/>
        /// </summary>
        public override LineComponentTypes LineComponentType
        {
            get { return LineComponentTypes.StartPointLengthAngle; }
        }
        #region IAElement Implementation
        /// <summary>
        /// Shallow copy
        /// </summary>
        /// <returns>A shallow copy</returns>
        public override object Clone()
        {
            StartPointLengthAngleLineComponent oNewStartPointLengthAngleLineComponent = new StartPointLengthAngleLineComponent();
            oNewStartPointLengthAngleLineComponent.Copy(this);
            return oNewStartPointLengthAngleLineComponent;
        }
        /// <summary>
        /// Deep copy
        /// </summary>
        /// <returns>A Deep copy</returns>
        public override object DeepClone()
        {
            StartPointLengthAngleLineComponent oNewStartPointLengthAngleLineComponent = new StartPointLengthAngleLineComponent();
            oNewStartPointLengthAngleLineComponent.DeepCopy(this);
            return oNewStartPointLengthAngleLineComponent;
        }
        /// <summary>
        /// Copies the parameters of the SourceObject<see cref="Object"/> to this <see cref="LineComponent"/>
        /// </summary>
        /// <param name="SourceObject">The <see cref="Object"/> to be copied from</param>
        public override void Copy(object SourceObject)
        {
            base.Copy(SourceObject);

            StartPointLengthAngleLineComponent oSource = (StartPointLengthAngleLineComponent)SourceObject;

            // Shares the start point, length and angle objects with the source.
            oStartPoint = oSource.oStartPoint;
            oLength = oSource.oLength;
            oAngle = oSource.oAngle;

        }
        /// <summary>
        /// Deep copies the parameters from the SourceObject<see cref="Object"/> to this <see cref="LineComponent"/>
        /// </summary>
        /// <param name="SourceObject">The <see cref="Object"/> to be deep copied from</param>
        public override void DeepCopy(object SourceObject)
        {
            // Unlike the start/end line form, this one calls base.DeepCopy.
            base.DeepCopy(SourceObject);

            StartPointLengthAngleLineComponent oSource = (StartPointLengthAngleLineComponent)SourceObject;

            oStartPoint = (TwoDimensionalPoint)oSource.oStartPoint.DeepClone();
            // A null source Length or Angle, as on a default instance, stays null in the copy.
            oLength = oSource.oLength != null ? (AValue)oSource.oLength.DeepClone() : null;
            oAngle = oSource.oAngle != null ? (AValue)oSource.oAngle.DeepClone() : null;

        }
        #endregion

        #region IAEDMLSerializableElement Implementation
        /// <summary>
        /// Loads the TELDATOR for this object from the <see cref="XmlElement"/> SourceNode
        /// </summary>
        /// <param name="SourceNode">The node to load the TELDATOR from</param>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            //Call "parent" logic
            if (SourceNode.ParentNode != null && SourceNode.ParentNode is XmlElement)
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);

            // A node with any other name is ignored, though base state has already been read from
            // the parent node.
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                foreach (XmlElement oElement in SourceNode.ChildNodes)
                {
                    switch (oElement.Name)
                    {
                        case "StartPoint":
                            // StartPoint is loaded in place, but Length and Angle are replaced by
                            // new objects, which raises property change notifications.
                            StartPoint.LoadFromTELDATOR((XmlElement)oElement.FirstChild);
                            break;
                        case "Length":
                            // The value is read from the child node; the Length and Angle
                            // attributes written by GenerateTELDATOR are never read back.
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
            //Call "parent" logic
            XmlElement oXmlElement = base.GenerateTELDATOR(ParentDocument, ParentNode);
            
            //Create the node to represent this instance
            XmlElement oRootNode = ParentDocument.CreateElement(TELDATORRootNodeName);
            
            //Append the root node to the svgx-ns:currentstate node
            CoreRoutines.GetDeepestChild(oXmlElement).AppendChild(oRootNode);

            //AddAttributes
            if (Length != null)
                oRootNode.SetAttribute("Length", Length.ToString());
            // The attributes repeat Length and Angle in ToString form alongside the child nodes
            // below.
            if (Angle != null)
                oRootNode.SetAttribute("Angle", Angle.ToString());

            //StartPoint node
            if (StartPoint != null)
            {
                //Append the StartPoint node
                oRootNode.AppendChild(ParentDocument.CreateElement("StartPoint"));
                //Generate the TELDATOR for the StartPoint
                oRootNode.LastChild.AppendChild(StartPoint.GenerateTELDATOR(ParentDocument, oRootNode.LastChild));
            }
            //Length node
            if (Length != null)
            {
                //Append the Length node
                oRootNode.AppendChild(ParentDocument.CreateElement("Length"));
                //Generate the TELDATOR for the Length
                oRootNode.LastChild.AppendChild(Length.GenerateTELDATOR(ParentDocument, oRootNode.LastChild));
            }
            //Angle node
            if (Angle != null)
            {
                //Append the Angle node
                oRootNode.AppendChild(ParentDocument.CreateElement("Angle"));
                //Generate the TELDATOR for the Angle
                oRootNode.LastChild.AppendChild(Angle.GenerateTELDATOR(ParentDocument, oRootNode.LastChild));
            }
            // Returns the base element, not oRootNode.
            return oXmlElement;
        }  
        #endregion

        #region IACodeDOMCreatable Implementation
        /// <summary>
        /// Generates the pre-creation <see cref="CodeStatementCollection"/> for this object
        /// </summary>
        /// <returns>The newly generated <see cref="CodeStatementCollection"/></returns>
        public override CodeStatementCollection GeneratePreStatements()
        {
            //Call "base" logic
            CodeStatementCollection oStatementCollection = base.GeneratePreStatements();

            //Add this objects pre-creation statements
            oStatementCollection.AddRange(StartPoint.GeneratePreStatements());
            // A null Length or Angle is skipped, as in GenerateExpression.
            if (Length != null)
                oStatementCollection.AddRange(Length.GeneratePreStatements());
            if (Angle != null)
                oStatementCollection.AddRange(Angle.GeneratePreStatements());

            return oStatementCollection;
        }
        /// <summary>
        /// Generates the post-creation <see cref="CodeStatementCollection"/> for this object
        /// </summary>
        /// <returns>The newly generated <see cref="CodeStatementCollection"/></returns>
        public override CodeStatementCollection GeneratePostStatements()
        {
            //Call "base" logic
            CodeStatementCollection oStatementCollection = base.GeneratePostStatements();

            //Add this objects post-creation statements
            oStatementCollection.AddRange(StartPoint.GeneratePostStatements());
            // A null Length or Angle is skipped.
            if (Length != null)
                oStatementCollection.AddRange(Length.GeneratePostStatements());
            if (Angle != null)
                oStatementCollection.AddRange(Angle.GeneratePostStatements());

            return oStatementCollection;
        }
        /// <summary>
        /// Generates the <see cref="CodeStatement"/> required to create a new instance object
        /// </summary>
        /// <returns>The newly created <see cref="CodeExpressionCollection"/></returns>
        public override CodeExpressionCollection GenerateExpression()
        {
            //Call "base" logic 
            CodeExpressionCollection oExpressionCollection = base.GenerateExpression();
            
            //Create the Auto Line creation CodeObjectCreateExpression
            CodeObjectCreateExpression oCreateLineComponent = new CodeObjectCreateExpression(typeof(WeltaRia.PKLibrary.LineComponent));
            //Add the StartPoint parameter
            oCreateLineComponent.Parameters.Add(StartPoint.GeneratePointCreationExpression());
            //Add the Length parameter
            if (Length != null)
            {
                // A null Length drops this argument, which shifts Angle into the second position
                // of the generated constructor call.
                oCreateLineComponent.Parameters.Add(Length.GenerateExpression());
            }
            //Add the Angle parameter
            if (Angle != null)
            {
                // With both values set, the arguments come out in the order start point, length,
                // angle.
                oCreateLineComponent.Parameters.Add(Angle.GenerateExpression());
            }
            //Add the Auto Line Creation expression to the ExpressionCollection
            oExpressionCollection.Add(oCreateLineComponent);
            
            //Return the ExpressionCollection
            return oExpressionCollection;
        }
        #endregion

        #region Validate
        /// <summary>
        /// A null StartPoint, Length or Angle counts as valid; only non-null parts are checked.
        /// </summary>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            //Call "base" logic
            bool bIsValid = true;

            // The error message may be overwritten by whichever check fails last.
            if (base.IsElementValid(ref ValidationErrorMessage))
            {
                //StartPoint
                if (StartPoint != null)
                    if (StartPoint.IsElementValid(ref ValidationErrorMessage) == false)
                        bIsValid = false;

                //Length
                if (Length != null)
                    if (Length.IsElementValid(ref ValidationErrorMessage) == false)
                        bIsValid = false;

                //Angle
                if (Angle != null)
                    if (Angle.IsElementValid(ref ValidationErrorMessage) == false)
                        bIsValid = false;
            }
            else
            {
                bIsValid = false;
            }
            // True only when the base and every non-null part pass.
            return bIsValid; // return this value
        }
        #endregion

    }
}

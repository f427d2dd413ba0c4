using System;
using System.Collections.Generic;
using System.CodeDom;
using System.Drawing;
using System.Xml;

using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORCore.Elements;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using WeltaRia.PKLibrary;
using static WeltaRia.PKLibrary.SharedLibrary;
using DorroTo.RenderControl.Primes;
namespace ZALDETIA.TELDATORCore.Elements.Component.LineComponent
{
    /// <summary>
    /// A line part given by two explicit points. Both points start as fresh default points, so a
    /// new instance never holds null points unless a caller assigns null.
    /// </summary>
    public class StartPointEndPointLineComponent : ALineComponent
    {
        /// <summary>
        /// The TELDATORRootNodeName
        /// </summary>
        public const string TELDATORRootNodeName = "StartPointEndPointLineComponent";

        /// <summary>
        /// The default instance matters because LoadFromTELDATOR loads into the existing point object
        /// rather than replacing it.
        /// </summary>
        private TwoDimensionalPoint oStartPoint = new TwoDimensionalPoint();
        private TwoDimensionalPoint oEndPoint = new TwoDimensionalPoint();

        public StartPointEndPointLineComponent()
        {
        }
        /// <summary>
        /// The points are stored by reference, so later changes to the passed points show up in
        /// this line.
        /// </summary>
        public StartPointEndPointLineComponent(TwoDimensionalPoint NewStartPoint, TwoDimensionalPoint NewEndPoint) : this()
        {
            // No property change notification is raised here, since the fields are set directly.
            oStartPoint = NewStartPoint;
            oEndPoint = NewEndPoint;
        }
        /// <summary>
        /// Gets/Sets the StartPoint
        /// </summary>
        public TwoDimensionalPoint StartPoint
        {
            get { return oStartPoint; }
            set
            {
                // A null value is accepted; the TELDATOR and validation code skip a null point, but
                // code generation and drawing do not check for it.
                oStartPoint = value;
                OnPropertyChanged("StartPoint");
            }
        }
        /// <summary>
        /// Gets/Sets the EndPoint
        /// </summary>
        public TwoDimensionalPoint EndPoint
        {
            get { return oEndPoint; }
            set 
            { 
                oEndPoint = value;
                OnPropertyChanged("EndPoint");
            }
        }
        /// <summary>
        /// Gets the <see cref="ZALDETIA.TELDATORCore.Elements.Component.LineComponent.LineComponentTypes"/> of this <see cref="LineComponent"/>
        /// </summary>
        public override LineComponentTypes LineComponentType
        {
            // Fixed per class; the base type relies on this value to tell line forms apart.
            get { return LineComponentTypes.StartPointEndPoint; }
        }
        #region IAElement Implementation

        /// <summary>
        /// Shallow copy
        /// </summary>
        /// <returns>A shallow copy</returns>
        public override object Clone()
        {
            // Copy shares the point objects with the source, so editing a point on the clone also
            // edits the original.
            StartPointEndPointLineComponent oNewStartPointEndPointLineComponent = new StartPointEndPointLineComponent();
            oNewStartPointEndPointLineComponent.Copy(this);
            return oNewStartPointEndPointLineComponent;
        }
        /// <summary>
        /// Deep copy
        /// </summary>
        /// <returns>A Deep copy</returns>
        public override object DeepClone()
        {
            StartPointEndPointLineComponent oNewStartPointEndPointLineComponent = new StartPointEndPointLineComponent();
            oNewStartPointEndPointLineComponent.DeepCopy(this);
            return oNewStartPointEndPointLineComponent;
        }
        /// <summary>
        /// Copies the parameters of the SourceObject<see cref="Object"/> to this <see cref="LineComponent"/>
        /// </summary>
        /// <param name="SourceObject">The <see cref="Object"/> to be copied from</param>
        public override void Copy(object SourceObject)
        {
            // The cast below throws InvalidCastException when SourceObject is another line form,
            // after base.Copy has already run.
            base.Copy(SourceObject);

            StartPointEndPointLineComponent oSource = (StartPointEndPointLineComponent)SourceObject;

            oStartPoint = oSource.oStartPoint;
            oEndPoint = oSource.oEndPoint;
        }
        /// <summary>
        /// Deep copies the parameters from the SourceObject<see cref="Object"/> to this <see cref="LineComponent"/>
        /// </summary>
        /// <param name="SourceObject">The <see cref="Object"/> to be deep copied from</param>
        public override void DeepCopy(object SourceObject)
        {
            // Only the base's shallow Copy runs here, so state held in the base is shared with the
            // source while the points below are deep cloned.
            base.Copy(SourceObject);

            StartPointEndPointLineComponent oSource = (StartPointEndPointLineComponent)SourceObject;

            // Throws NullReferenceException if the source has a null point.
            oStartPoint = (TwoDimensionalPoint)oSource.oStartPoint.DeepClone();
            oEndPoint = (TwoDimensionalPoint)oSource.oEndPoint.DeepClone();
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

            // A node with any other name is ignored silently, leaving the points as they were
            // apart from the base state already loaded from the parent node.
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                // The foreach casts every child to XmlElement, so a comment or text node among the
                // children throws InvalidCastException.
                foreach (XmlElement oElement in SourceNode.ChildNodes)
                {
                    switch (oElement.Name)
                    {
                        case "StartPoint":
                            // The point object is loaded in place rather than replaced, so an
                            // instance shared through Copy is changed for both owners.
                            oStartPoint.LoadFromTELDATOR((XmlElement)oElement.FirstChild);
                            break;
                        case "EndPoint":
                            oEndPoint.LoadFromTELDATOR((XmlElement)oElement.FirstChild);
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// The output nests the point TELDATOR inside "StartPoint" and "EndPoint" wrapper elements, the
        /// same layout LoadFromTELDATOR reads back through FirstChild.
        /// </summary>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            //Call "parent" logic
            XmlElement oXmlElement = base.GenerateTELDATOR(ParentDocument, ParentNode);

            //Create the node to represent this instance
            XmlElement oRootNode = ParentDocument.CreateElement(TELDATORRootNodeName);

            //Append the root node to the svgx-ns:currentstate node
            CoreRoutines.GetDeepestChild(oXmlElement).AppendChild(oRootNode);

            //StartPoint node
            if (StartPoint != null)
            {
                //Append the StartPoint node
                oRootNode.AppendChild(ParentDocument.CreateElement("StartPoint"));
                //Generate the TELDATOR for the StartPoint
                oRootNode.LastChild.AppendChild(StartPoint.GenerateTELDATOR(ParentDocument, oRootNode.LastChild));
            }
            //EndPoint node
            if (EndPoint != null)
            {
                //Append the EndPoint node
                oRootNode.AppendChild(ParentDocument.CreateElement("EndPoint"));
                //Generate the TELDATOR for the EndPoint
                oRootNode.LastChild.AppendChild(EndPoint.GenerateTELDATOR(ParentDocument, oRootNode.LastChild));
            }
            // The base element is returned rather than oRootNode, so callers receive the whole
            // subtree.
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
            // Statements are collected in start-then-end order; the end point's pre-statements may
            // rely on that ordering. A null point throws here.
            oStatementCollection.AddRange(EndPoint.GeneratePreStatements());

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
            oStatementCollection.AddRange(EndPoint.GeneratePostStatements());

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
            //Add the StartPoint and EndPoint parameters
            oCreateLineComponent.Parameters.Add(StartPoint.GeneratePointCreationExpression());
            // The argument order, start then end, must match the order of the PKLibrary
            // LineComponent constructor parameters.
            oCreateLineComponent.Parameters.Add(EndPoint.GeneratePointCreationExpression());

            //Add the Auto Line Creation expression to the ExpressionCollection
            oExpressionCollection.Add(oCreateLineComponent);
            
            //Return the ExpressionCollection
            return oExpressionCollection;
        }
        #endregion

        #region IARenderControlDrawable Implementation
        /// <summary>
        /// Draws the object onto the Graphics
        /// </summary>
        /// <param name="SourceGraphics">The <see cref="Graphics"/></param>
        public override void DrawGDIPrime(Graphics SourceGraphics)
        {
            //Call "base" logic
            base.DrawGDIPrime(SourceGraphics);

            //Draw the Line from StartPoint to EndPoint
            SourceGraphics.DrawLine(new Pen(Color.Red), StartPoint.GenerateDrawingPoint(), EndPoint.GenerateDrawingPoint());
        }
        #endregion

        #region Validate
        /// <summary>
        /// Returns false when the base check fails, without checking the points. A null point is
        /// treated as valid here.
        /// </summary>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            //Call "base" logic
            bool bIsValid = true;

            // ValidationErrorMessage is passed through by ref, so each failing check may overwrite
            // the message from an earlier one.
            if (base.IsElementValid(ref ValidationErrorMessage))
            {
                //StartPoint
                if (StartPoint != null)
                    if (StartPoint.IsElementValid(ref ValidationErrorMessage) == false)
                        bIsValid = false;

                //EndPoint
                if (EndPoint != null)
                    if (EndPoint.IsElementValid(ref ValidationErrorMessage) == false)
                        bIsValid = false;
            }
            else
            {
                // Points are not checked when the base already fails.
                bIsValid = false;
            }
            // True only when the base and every non-null point pass.
            return bIsValid; // return this value
        }
        #endregion

    }
}

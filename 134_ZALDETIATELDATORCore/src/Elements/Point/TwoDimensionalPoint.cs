using System.Collections.Generic;
using System.Xml;
using System.Drawing;
using System.Windows.Forms;
using System.CodeDom.Compiler;
using WeltaRia.PKLibrary;
using ZALDETIA.TELDATORCore.Elements.Value;
using System.CodeDom;

namespace ZALDETIA.TELDATORCore.Elements.Point
{
    /// <summary>
    /// An TELDATOR point that holds both X and Y coordinates.  It can be traslated to a System.Drawing.PointF 
    /// </summary>
    public class TwoDimensionalPoint : AEDMLElement
    {
        /// <summary>
        /// TELDATOR root node name for two dimensional point document node.  Value: "TwoDimensionalPoint"
        /// </summary>
        public const string TELDATORRootNodeName = "TwoDimensionalPoint";

        private AValue oX;
        private AValue oY;

        /// <summary>
        /// Initializes a new instance of the <see cref="TwoDimensionalPoint"/> class from a TELDATOR element.
        /// </summary>
        /// <param name="SourceNode">
        /// TELDATOR element to be used when initializing new instance of this class.
        /// </param>
        /// <returns>
        /// A new instance of the <see cref="TwoDimensionalPoint"/> class built from a TELDATOR element.
        /// </returns>
        public static TwoDimensionalPoint GetFromTELDATOR(XmlElement SourceNode)
        {
            // Stays null when the node name is not "TwoDimensionalPoint", so callers must check
            // the result before using it.
            TwoDimensionalPoint TempPoint = null;
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                TempPoint = new TwoDimensionalPoint();
                TempPoint.LoadFromTELDATOR(SourceNode);
            }
            return TempPoint;
        }

        /// <summary>
        /// Initializes a new instance of a two dimensional TELDATOR point.
        /// </summary>
        /// <returns>
        /// A new instance of a two dimensional TELDATOR point.
        /// </returns>
        public TwoDimensionalPoint() { }

        /// <summary>
        /// Initializes a new instance of a two dimensional TELDATOR point with the specified X and Y values.
        /// </summary>
        /// <param name="NewX">
        /// X value of new two dimensional point.
        /// </param>
        /// <param name="NewY">
        /// Y value of new two dimensional point.
        /// </param>
        /// <returns>
        /// A new instance of a two dimensional TELDATOR point.
        /// </returns>
        public TwoDimensionalPoint(AValue NewX, AValue NewY)
            : this()
        {
            this.oX = NewX;
            this.oY = NewY;
        }

        /// <summary>
        /// Gets or sets the X value of the two dimensional point.
        /// </summary>
        public AValue X
        {
            get { return oX; }
            set { oX = value; OnPropertyChanged("X"); }
        }
        /// <summary>
        /// Gets or sets the Y value of the two dimensional point.
        /// </summary>
        public AValue Y
        {
            get { return oY; }
            set { oY = value; OnPropertyChanged("Y"); }
        }

        /// <summary>
        /// Translates TELDATOR two dimensional point into a data representation of the point that C# handles.
        /// </summary>
        /// <returns>
        /// A data representation of the point that C# handles.
        /// </returns>
        public System.Drawing.PointF GenerateDrawingPoint()
        {
            // Both coordinates must already be set, and GetValue must return text that float.Parse
            // accepts under the current culture. Otherwise this throws, for example on "1,5" in a
            // culture whose decimal separator is a period.
            return new PointF(float.Parse(oX.GetValue()), float.Parse(oY.GetValue()));
        }

        /// <summary>
        /// Translates TELDATOR two dimensional point into a data representation of the point that C# handles.
        /// </summary>
        /// <returns>
        /// A data representation of the point that C# handles.
        /// </returns>
        public System.Drawing.PointF GenerateVirtualDrawingPoint()
        {
            // This builds the same point as GenerateDrawingPoint, from the same values and with
            // the same parsing rules.
            return new PointF(float.Parse(oX.GetValue()), float.Parse(oY.GetValue()));
        }

        /// <summary>
        /// Generates all the statements that need to occur before the last statement that calls the point.
        /// </summary>
        /// <returns>
        /// A code statement collection that includes all the statements that need to occur earlier than the last statement that calls the point.
        /// </returns>
        public virtual CodeStatementCollection GeneratePreStatements()
        {
            CodeStatementCollection TempStatements = new CodeStatementCollection();
            // X statements are added before Y statements, so any setup code generated for X runs
            // before the setup code for Y.
            TempStatements.AddRange(X.GeneratePreStatements());
            TempStatements.AddRange(Y.GeneratePreStatements());
            return TempStatements;
        }

        /// <summary>
        /// Generates all the statements that need to occur after the last statement that calls the point.
        /// </summary>
        /// <returns>
        /// A code statement collection that includes all the statements that need to occur after the last statement that calls the point.
        /// </returns>
        public virtual CodeStatementCollection GeneratePostStatements()
        {
            CodeStatementCollection TempStatements = new CodeStatementCollection();
            TempStatements.AddRange(X.GeneratePostStatements());
            TempStatements.AddRange(Y.GeneratePostStatements());
            return TempStatements;
        }

        /// <summary>
        /// Generates a code statement that exposes the algorithm represented by the TELDATOR instance in C# code.
        /// </summary>
        /// <returns>
        /// A code object create expression that exposes the algorithm represented by the TELDATOR instance in C# code.
        /// </returns>
        public virtual CodeObjectCreateExpression GeneratePointCreationExpression()
        {
            // Builds "new PointD(x, y)". A coordinate that is null is left out, so a half-set
            // point produces a constructor call with a single argument.
            CodeObjectCreateExpression TempCreationExpression = new CodeObjectCreateExpression(typeof(PointD));
            if (X != null)
            {
                CodeExpression TempExpression = X.GenerateExpression();
                // Both halves of this test are the same, so a cast to double is added whenever the
                // value type does not resolve to double. That includes names that do not resolve
                // at all.
                if (CoreRoutines.GetTypeFromName(X.GetValueType()) != typeof(double) || CoreRoutines.GetTypeFromName(X.GetValueType()) != typeof(double))
                {
                    TempExpression = new CodeCastExpression(typeof(double), TempExpression);
                }
                // The cast is created before this null check, so a null expression that went
                // through the cast is still added as an argument.
                if (TempExpression != null) TempCreationExpression.Parameters.Add(TempExpression);
            }
            if (Y != null)
            {
                CodeExpression TempExpression = Y.GenerateExpression();
                if (CoreRoutines.GetTypeFromName(Y.GetValueType()) != typeof(double) || CoreRoutines.GetTypeFromName(Y.GetValueType()) != typeof(double))
                {
                    TempExpression = new CodeCastExpression(typeof(double), TempExpression);
                }
                if (TempExpression != null) TempCreationExpression.Parameters.Add(TempExpression);
            }
            return TempCreationExpression;
        }

        /// <summary>
        /// Gets the element type of the TELDATOR instance.
        /// </summary>
        public override TELDATORElementTypes TELDATORElementType
        {
            get { return TELDATORElementTypes.Point; }
        }

        /// <summary>
        /// Returns a shallow copy of this TELDATOR instance.
        /// </summary>
        /// <returns>
        /// A shallow copy of this TELDATOR instance.
        /// </returns>
        public override object Clone()
        {
            // Copy only shares the X and Y references with the source, so changing a value object
            // on the copy also changes it on the source.
            TwoDimensionalPoint NewCopy = new TwoDimensionalPoint();
            NewCopy.Copy(this);
            return NewCopy;
        }

        /// <summary>
        /// Returns a deep copy of this TELDATOR instance.
        /// </summary>
        /// <returns>
        /// A deep copy of this TELDATOR instance.
        /// </returns>
        public override object DeepClone()
        {
            TwoDimensionalPoint NewCopy = new TwoDimensionalPoint();
            NewCopy.DeepCopy(this);
            return NewCopy;
        }

        /// <summary>
        /// Copies the source object TELDATOR instance.
        /// </summary>
        /// <returns>
        /// void.
        /// </returns>
        public override void Copy(object SourceObject)
        {
            base.Copy(SourceObject);
            TwoDimensionalPoint SourceElement = (TwoDimensionalPoint)SourceObject;
            this.oX = SourceElement.oX;
            this.oY = SourceElement.oY;
        }

        /// <summary>
        /// Deep copies the source object TELDATOR instance.
        /// </summary>
        /// <returns>
        /// void.
        /// </returns>
        public override void DeepCopy(object SourceObject)
        {
            base.DeepCopy(SourceObject);
            TwoDimensionalPoint SourceElement = (TwoDimensionalPoint)SourceObject;
            // Throws if either source coordinate is null. Only DeepCopy has this requirement; the
            // shallow Copy does not.
            this.oX = (AValue)SourceElement.oX.DeepClone();
            this.oY = (AValue)SourceElement.oY.DeepClone();
        }

        /// <summary>
        /// Loads the TELDATOR instance from an XML document.
        /// </summary>
        /// <param name="SourceNode">
        /// XML document which contains the TELDATOR.
        /// </param>
        /// <returns>
        /// void.
        /// </returns>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // The base element reads its own data from the enclosing element, so the loader runs
            // with the parent node rather than with this node.
            if (SourceNode.ParentNode != null && SourceNode.ParentNode.NodeType == XmlNodeType.Element) base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            if (SourceNode.Name == TwoDimensionalPoint.TELDATORRootNodeName)
            {
                // The cast in the foreach requires every child node to be an element. A comment or
                // text child between the elements throws InvalidCastException.
                foreach (XmlElement ChildNode in SourceNode.ChildNodes)
                {
                    switch (ChildNode.Name)
                    {
                        case "X":
                            // The value node must be the first child of the "X" wrapper. A missing
                            // child, or one that is not an element, fails here.
                            this.X = AValue.GetFromTELDATOR((XmlElement)ChildNode.FirstChild);
                            break;
                        case "Y":
                            this.Y = AValue.GetFromTELDATOR((XmlElement)ChildNode.FirstChild);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Generates an XML element document for this TELDATOR instance.
        /// </summary>
        /// <param name="ParentDocument">
        /// Parent XML document to the document element that will be generated.
        /// </param>
        /// <param name="ParentNode">
        /// Parent XML element to the XML element that will be generated.
        /// </param>
        /// <returns>
        /// XML element document for this TELDATOR instance.
        /// </returns>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // The returned element is not attached to ParentNode. Attaching it is left to the
            // caller.
            XmlElement TempRoot = ParentDocument.CreateElement( TwoDimensionalPoint.TELDATORRootNodeName);
            if (this.X != null)
            {
                TempRoot.AppendChild(ParentDocument.CreateElement("X"));
                // The wrapper is appended first so that LastChild refers to it while the value
                // element is added underneath.
                TempRoot.LastChild.AppendChild(this.X.GenerateTELDATOR(ParentDocument, TempRoot.LastChild ) );
            }
            if (this.Y != null)
            {
                TempRoot.AppendChild(ParentDocument.CreateElement("Y"));
                TempRoot.LastChild.AppendChild(this.Y.GenerateTELDATOR(ParentDocument, TempRoot.LastChild));
            }
            return TempRoot;
        }

        /// <summary>
        /// Determines whether the TELDATOR instance is valid.
        /// </summary>
        /// <param name="ValidationErrorMessage">
        /// The update error message.
        /// </param>
        /// <returns>
        /// True if the TELDATOR instance is valid, otherwise false..
        /// </returns>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            // Both coordinates must be present. Because of short-circuit evaluation, Y is not
            // validated when X fails, so only X's message is added.
            if (this.X != null && this.Y != null && this.X.IsElementValid(ref ValidationErrorMessage) && this.Y.IsElementValid(ref ValidationErrorMessage)) return true;
            else return false;
        }

    }
}

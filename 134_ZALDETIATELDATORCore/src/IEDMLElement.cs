using System;
using System.Linq;
using System.Xml;

namespace ZALDETIA.TELDATORCore
{
    /// <summary>
    /// Various types of TELDATOR elements.
    /// </summary>
    public enum TELDATORElementTypes
    {
        /// <summary>
        /// This is the default value (0), so an unset element type reads as NotSpecified.
        /// </summary>
        NotSpecified,
        Property,
        Value,
        Mutator,
        Component,
        Point,
        Model,
        FormulaVariable,
        Scene,
        ConnectionPoint
    }


    /// <summary>
    /// Class represents any possible TELDATOR element.
    /// </summary>
    public interface IEDMLElement
    {
        /// <summary>
        /// Gets the unique ID of the element.
        /// </summary>
        Guid UniqueID { get; }


        /// <summary>
        /// Gets the type of TELDATOR element.
        /// </summary>
        TELDATORElementTypes TELDATORElementType { get; }


        /// <summary>
        /// Loads data from TELDATOR node passed.
        /// </summary>
        /// <param name="SourceNode">Source node where TELDATOR resides.</param>
        void LoadFromTELDATOR(XmlElement SourceNode);


        /// <summary>
        /// Generates an TELDATOR representation of the current object.
        /// </summary>
        /// <param name="ParentDocument">Parent document to create element.</param>
        /// <param name="ParentNode">Parent node where element is attached.</param>
        /// <returns>TELDATOR representation of object.</returns>
        XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode);


        /// <summary>
        /// Tests the element for correct formations.
        /// </summary>
        /// <param name="ValidationErrorMessage">Error message as to why the validation 
        /// failed.</param>
        /// <returns>True if element is fine, false if element is invalid.</returns>
        bool IsElementValid(ref string ValidationErrorMessage);
    }
}

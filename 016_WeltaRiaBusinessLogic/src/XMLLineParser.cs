using System;
using System.Collections.Generic;
using System.Xml.Linq;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// A helper class to parse a line and convert it into a XMLLineItem 
    /// </summary>
    public class XMLLineParser
    {
        /// <summary>
        /// A class that contains all the attributes like WindowSetID, subunit type, etc for the line
        /// </summary>
        public class XMLLineItem
        {
            /// <summary>
            /// Holds 0 until the parser assigns it from the required window set number.
            /// </summary>
            public int WindowsetID;
            /// <summary>
            /// Order is window set dimensions, grille choices, window dimensions, window questions,
            /// subunits, then wrapping questions.
            /// </summary>
            public List<ConfigurationAttribute> Attributes = new List<ConfigurationAttribute>();
        }

        /// <summary>
        /// A static function to parse an XML exported line and convert it into an XMLLineItem instance
        /// </summary>
        /// <param name="lineElem"></param>
        /// <returns>XMLLineItem</returns>
        public static XMLLineItem ParseXMLForLine(XElement lineElem)
        {
            XMLLineItem item = new XMLLineItem();
            // The window set element is the only required section; window, subunit and wrapping
            // sections may each be absent without error.
            XElement winSetElem = lineElem.Element("windowset");
            if (winSetElem != null)
            {
                //Search for WindowsetID
                item.WindowsetID = Convert.ToInt32(winSetElem.Element("windowsetid").Value);
                //Search for Dimensions (Width, Height, RO for Set/ Frame/ Groove), UnderhangOption
                item.Attributes.AddRange(FillDimensionInformation(winSetElem, AttributeTypes.WindowsetDimension));
            }
            else
            {
                // Raised when the window set element itself is missing; a present element without
                // a number child, or with non-numeric text, fails in the conversion above instead.
                throw new Exception("The XML for this line does not contain a windowsetid node, which is required.");
            }

            //Read up Window level attributes
            winSetElem = lineElem.Element("window");
            if (winSetElem != null)
            {
                //Grille stuff
                XElement tempElem = winSetElem.Element("grilleappid");
                // An empty grille element is treated the same as a missing one and adds nothing.
                if (tempElem != null && tempElem.Value != string.Empty)
                {
                    ConfigurationAttribute attribute = new ConfigurationAttribute();
                    attribute.Value = tempElem.Value;
                    attribute.Type = AttributeTypes.GrilleApp;
                    item.Attributes.Add(attribute);
                }
                tempElem = winSetElem.Element("grillepatternid");
                if (tempElem != null && tempElem.Value != string.Empty)
                {
                    ConfigurationAttribute attribute = new ConfigurationAttribute();
                    attribute.Value = tempElem.Value;
                    attribute.Type = AttributeTypes.GrillePattern;
                    item.Attributes.Add(attribute);
                }
                //Search for Window dimensions
                item.Attributes.AddRange(FillDimensionInformation(winSetElem, AttributeTypes.WindowDimension));
                //Search for Window questions
                item.Attributes.AddRange(FillQuestionInformation(winSetElem, AttributeTypes.WindowQuestion));
                //Search for subunits AND THEIR questions as well as dimensions
                winSetElem = winSetElem.Element("subunits");
                if (winSetElem != null)
                {
                    // Each subunit yields exactly one attribute, even when its type is
                    // unrecognised.
                    foreach (XElement subunitElem in winSetElem.Elements("subunit"))
                    {
                        ConfigurationAttribute attribute = new ConfigurationAttribute();
                        // NotSpecified is the default for a subunit whose type element is absent or
                        // holds an unrecognised name.
                        attribute.SubUnitType = SubUnitTypes.NotSpecified;
                        XElement tempSubUnitElem = subunitElem.Element("subunittype");
                        if (tempSubUnitElem != null)
                        {
                            attribute.UnitType = UnitTypes.SubUnit;
                            //Peek to see if the subunit is one of the SubUnitTypes enum
                            foreach (SubUnitTypes type in Enum.GetValues(typeof(SubUnitTypes)))
                            {
                                // The match ignores case, so "Casement" and "casement" both map to
                                // the same enum member; a value matching no member leaves the type
                                // as NotSpecified and the attribute is still added.
                                if (tempSubUnitElem.Value.ToLower() == type.ToString().ToLower())
                                {
                                    attribute.WindowIndex = 0;
                                    attribute.WindowsetId = item.WindowsetID;
                                    attribute.SubUnitType = type;
                                    break;
                                }
                            }
                        }
                        item.Attributes.AddRange(FillQuestionInformation(subunitElem, AttributeTypes.WindowQuestion));
                        item.Attributes.AddRange(FillDimensionInformation(subunitElem, AttributeTypes.WindowDimension));
                        item.Attributes.Add(attribute);
                    }
                }
            }
            //Read up wrapping level attributes
            winSetElem = lineElem.Element("wrapping");
            // Wrapping answers are read independently of the window section and are added after
            // the window and subunit attributes.
            if (winSetElem != null)
            {
                item.Attributes.AddRange(FillQuestionInformation(winSetElem, AttributeTypes.WrappingQuestion));
            }
            // Every collected attribute, including the window set dimensions read before the
            // window set number was known, gets the window set number, a window index of 0 and the
            // window unit type here, so this loop must stay after all attributes are added.
            foreach (ConfigurationAttribute attribute in item.Attributes)
            {
                attribute.WindowIndex = 0;
                attribute.WindowsetId = item.WindowsetID;
                attribute.UnitType = UnitTypes.Window;
            }
            // The returned item always carries a window set number, because a missing window set
            // element throws before anything is returned.
            return item;
        }

        /// <summary>
        /// Helper method to read an element and return configuration attributes for dimensions
        /// </summary>
        /// <param name="element"></param>
        /// <param name="type"></param>
        /// <returns></returns>
        private static List<ConfigurationAttribute> FillDimensionInformation(XElement element, AttributeTypes type)
        {
            XElement dimensionElem = element.Element("dimensions");
            List<ConfigurationAttribute> attributes = new List<ConfigurationAttribute>();
            // With no dimensions element the result is an empty list, so callers can always add
            // the result without a null check.
            if (dimensionElem != null)
            {
                foreach (XElement temp in dimensionElem.Elements("dimension"))
                {
                    XElement nameElem = temp.Element("dimensionbackendname");
                    // A dimension without a backend name is skipped entirely, and so is one whose
                    // answer name and value are both missing or empty.
                    if (nameElem != null)
                    {
                        ConfigurationAttribute attribute = new ConfigurationAttribute();
                        attribute.Name = nameElem.Value;
                        attribute.Type = type;
                        XElement valueElem = temp.Element("answerbackendname");
                        XElement valElem = temp.Element("value");
                        // The answer name wins over the raw value: when both are present and
                        // non-empty, only the answer name is kept.
                        if (valueElem != null && valueElem.Value != string.Empty)
                        {
                            attribute.Value = valueElem.Value;
                            attributes.Add(attribute);
                        }
                        else if (valElem != null && valElem.Value != string.Empty)
                        {
                            attribute.Value = valElem.Value;
                            attributes.Add(attribute);
                        }
                    }
                }
            }
            return attributes;
        }
        /// <summary>
        /// Helper method to read an element and return configuration attributes for questions
        /// </summary>
        /// <param name="element"></param>
        /// <param name="type"></param>
        /// <returns></returns>
        private static List<ConfigurationAttribute> FillQuestionInformation(XElement element, AttributeTypes type)
        {
            XElement questionsElem = element.Element("questions");
            List<ConfigurationAttribute> attributes = new List<ConfigurationAttribute>();
            // With no questions element the result is an empty list.
            if (questionsElem != null)
            {
                foreach (XElement temp in questionsElem.Elements("question"))
                {
                    XElement nameElem = temp.Element("questionbackendname");
                    // Questions follow the same rules as dimensions: no backend name, or neither a
                    // non-empty answer name nor a non-empty value, means no attribute.
                    if (nameElem != null)
                    {
                        ConfigurationAttribute attribute = new ConfigurationAttribute();
                        attribute.Name = nameElem.Value;
                        attribute.Type = type;
                        XElement valueElem = temp.Element("answerbackendname");
                        XElement valElem = temp.Element("value");
                        if (valueElem != null && valueElem.Value != string.Empty)
                        {
                            attribute.Value = valueElem.Value;
                            attributes.Add(attribute);
                        }
                        else if (valElem != null && valElem.Value != string.Empty)
                        {
                            attribute.Value = valElem.Value;
                            attributes.Add(attribute);
                        }
                    }
                }
            }
            return attributes;
        }
    }
}

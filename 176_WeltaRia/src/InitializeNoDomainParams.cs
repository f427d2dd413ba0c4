/*
 * Two parameter holders. One holds a preference list and a config file override path. The other
 * carries a serialized line item master, change XML, flags, and QA snapshot values and
 * differences. UpdateProductKnowledgeParams serializes by comparing each value with a freshly
 * constructed instance and writing only those that differ; because the defaults are null and
 * false, only non-null strings and true flags appear. Loading clears every value first and then
 * reads elements by name, so anything missing from the XML comes back at its default. The
 * constructors chain to the eight-argument one, which starts from the cleared state.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    /// <summary>
    /// used as the parameter structure for calling InitializeNoDomain
    /// </summary>
    public class InitializeNoDomainParams
    {
        public clsPreferencesList PreferencesList { get; set; }
        public string ParadigmPlusConfigFileOverridePath { get; set; }
        public InitializeNoDomainParams()
        {
        }
    }

    /// <summary>
    /// Every string value here is already serialized, so apart from the OutputQADifferences set the
    /// type holds no live objects.
    /// </summary>
    public class UpdateProductKnowledgeParams
    {
        #region String properties
        /// <summary>
        /// Set by the main constructor from clsLineItemMaster.GetSerialization; WriteElementString
        /// escapes its markup as text, and InnerText reads it back unchanged.
        /// </summary>
        public string SerializedLineItemMaster
        {
            get;
            set;
        }
        public string ChangesXML
        {
            get;
            set;
        }
        #endregion

        #region bool properties
        // need to be able to not recompute PK but still do the remaining part of UpdateProductKnowledge
        public bool IgnoreChangedPKData
        {
            get;
            set;
        }
        #endregion

        #region ConformanceRule results
        /// <summary>
        /// Not set by any constructor; it is only assigned directly or loaded from XML.
        /// </summary>
        public string SerializedConformanceRuleResults
        {
            get;
            set;
        }
        #endregion

        #region Add ForCopy and RunNomenclaturePKTest properties

        public bool ForCopy
        {
            get;
            set;
        }

        public bool RunNomenclaturePKTest
        {
            get;
            set;
        }

        public string SerializedNomenclaturePKTestData
        {
            get;
            set;
        }

        #endregion

        #region QA Snapshot
        /// <summary>
        /// Inputs:
        /// 
        /// Option 1:
        /// CalculateQASnapshot can be true with following combos:
        /// => IqpQaSnapshot (new line)
        /// => IqpSnapshot  (new line)
        /// 
        /// Option 2:
        /// CalculateQASnapshot can be false with following combinations:
        /// =>  InputSnapShot + ChangesXml (if false, then just use InputSnapShot - late binding value)
        /// 
        /// 
        /// </summary>
        public bool CalculateQASnapshot { get; set; }

        /// <summary>
        /// Late binding information when configuring a unit...
        /// 
        /// (Normal Individual Configurator) - Input Snapshot = IpqSnapshot, CalculateQASnapshot = false
        /// (IQP) - Input Snapshot = IpqSnapshot, CalculateQASnapshot = false
        /// 
        /// </summary>
        public string OutputQASnapshotSerialized { get; set; }

        /// <summary>
        /// Late binding information when configuring a unit...
        /// 
        /// (Normal Individual Configurator) - Input Snapshot = IpqSnapshot, CalculateQASnapshot = false
        /// (IQP) - Input Snapshot = IpqSnapshot, CalculateQASnapshot = false
        /// 
        /// </summary>
        public string InputQASnapshotSerialized { get; set; }

        /// <summary>
        /// These are the Differences
        /// </summary>
        public HashSet<PKTestingQAError> OutputQADifferences { get; set; }

        /// <summary>
        /// Set only through the eight-argument constructor or directly, and written to XML only
        /// when true.
        /// </summary>
        public bool AnswerUnansweredQuestions { get; set; }

        #endregion


        #region Intialize
        /// <summary>
        /// Clear gives every value its default, which GetSerialization relies on when it compares
        /// against a new instance.
        /// </summary>
        public UpdateProductKnowledgeParams()
        {
            this.Clear();
        }

        /// <summary>
        /// Private; called on construction and at the start of every load.
        /// </summary>
        private void Clear()
        {
            this.SerializedLineItemMaster = null;
            this.ChangesXML = null;
            this.IgnoreChangedPKData = false;
            this.SerializedConformanceRuleResults = null;
            this.ForCopy = false;
            this.RunNomenclaturePKTest = false;
            this.SerializedNomenclaturePKTestData = null;

            this.CalculateQASnapshot = false;
            this.OutputQASnapshotSerialized = null;
            this.InputQASnapshotSerialized = null;
            this.OutputQADifferences = null;
            this.AnswerUnansweredQuestions = false;
        }

        /// <summary>
        /// Chains to the next overload with runNomenclaturePKTest false, and that overload chains
        /// on in turn until every omitted argument is false or null.
        /// </summary>
        public UpdateProductKnowledgeParams(clsLineItemMaster lineItemMaster, string changesXML, bool ignoreChangedPKData)
            : this(lineItemMaster, changesXML, ignoreChangedPKData, false)
        {
        }

        public UpdateProductKnowledgeParams(clsLineItemMaster lineItemMaster, string changesXML, bool ignoreChangedPKData, bool runNomenclaturePKTest)
            : this(lineItemMaster, changesXML, ignoreChangedPKData, runNomenclaturePKTest, false)
        {
        }

        public UpdateProductKnowledgeParams(clsLineItemMaster lineItemMaster, string changesXML, bool ignoreChangedPKData, bool runNomenclaturePKTest, bool forCopy)
            : this(lineItemMaster, changesXML, ignoreChangedPKData, runNomenclaturePKTest, forCopy, false, null, false)
        {
        }

        /// <summary>
        /// Runs the parameterless constructor first, so SerializedConformanceRuleResults,
        /// SerializedNomenclaturePKTestData, OutputQASnapshotSerialized and OutputQADifferences
        /// stay null.
        /// </summary>
        public UpdateProductKnowledgeParams(clsLineItemMaster lineItemMaster, string changesXML, bool ignoreChangedPKData, bool runNomenclaturePKTest, bool forCopy, 
                    bool calculateQASnapshot, string inputQASnapshotSerialized, bool answerUnansweredQuestions)
            : this()
        {
            // The line item master is serialized at construction, so later changes to that object
            // are not reflected here; lineItemMaster must not be null.
            this.SerializedLineItemMaster = lineItemMaster.GetSerialization();
            this.ChangesXML = changesXML;
            this.IgnoreChangedPKData = ignoreChangedPKData;
            this.ForCopy = forCopy;
            this.RunNomenclaturePKTest = runNomenclaturePKTest;
            this.CalculateQASnapshot = calculateQASnapshot;
            this.InputQASnapshotSerialized = inputQASnapshotSerialized;
            this.AnswerUnansweredQuestions = answerUnansweredQuestions;
        }
        #endregion Intialize


        #region Helper Serialization
        public string GetSerialization()
        {
            StringBuilder s = new StringBuilder();
            // The using block disposes the writer after the explicit Flush, so s is complete when
            // it is read.
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(s, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
            }
            return s.ToString();
        }

        private void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("UpdateProductKnowledgeParams");
            UpdateProductKnowledgeParams defaults = new UpdateProductKnowledgeParams();    // for the purpose of omitting values that are not different than defaults

            // Both operands are strings, so != compares content. Null is skipped, while an empty
            // string differs from null and is written as an empty element that loads back as an
            // empty string.
            if (this.SerializedLineItemMaster != defaults.SerializedLineItemMaster)
            {
                myXmlTextWriter.WriteElementString("SerializedLineItemMaster", this.SerializedLineItemMaster);
            }

            if (this.ChangesXML != defaults.ChangesXML)
            {
                myXmlTextWriter.WriteElementString("ChangesXML", this.ChangesXML);
            }

            if (this.IgnoreChangedPKData != defaults.IgnoreChangedPKData)
            {
                // Writes "True" for a set flag; false is never written because it equals the
                // default.
                myXmlTextWriter.WriteElementString("IgnoreChangedPKData", this.IgnoreChangedPKData.ToString(CultureInfo.InvariantCulture));
            }

            if (this.SerializedConformanceRuleResults != defaults.SerializedConformanceRuleResults)
            {
                myXmlTextWriter.WriteElementString("SerializedConformanceRuleResults", this.SerializedConformanceRuleResults);
            }

            if (this.ForCopy != defaults.ForCopy)
            {
                myXmlTextWriter.WriteElementString("ForCopy", this.ForCopy.ToString(CultureInfo.InvariantCulture));
            }

            if (this.RunNomenclaturePKTest != defaults.RunNomenclaturePKTest)
            {
                myXmlTextWriter.WriteElementString("RunNomenclaturePKTest", this.RunNomenclaturePKTest.ToString(CultureInfo.InvariantCulture));
            }

            if (this.SerializedNomenclaturePKTestData != defaults.SerializedNomenclaturePKTestData)
            {
                myXmlTextWriter.WriteElementString("SerializedNomenclaturePKTestData", this.SerializedNomenclaturePKTestData);
            }

            #region QA Snapshot and Differences

            if (this.CalculateQASnapshot != defaults.CalculateQASnapshot)
            {
                myXmlTextWriter.WriteElementString("CalculateQASnapshot", this.CalculateQASnapshot.ToString(CultureInfo.InvariantCulture));
            }
            if (this.OutputQASnapshotSerialized != defaults.OutputQASnapshotSerialized)
            {
                myXmlTextWriter.WriteElementString("OutputQASnapshotSerialized", this.OutputQASnapshotSerialized);
            }
            if (this.InputQASnapshotSerialized != defaults.InputQASnapshotSerialized)
            {
                myXmlTextWriter.WriteElementString("InputQASnapshotSerialized", this.InputQASnapshotSerialized);
            }
            if (this.AnswerUnansweredQuestions != defaults.AnswerUnansweredQuestions)
            {
                myXmlTextWriter.WriteElementString("AnswerUnansweredQuestions", this.AnswerUnansweredQuestions.ToString(CultureInfo.InvariantCulture));
            }
            // Compared with null rather than the default, so an empty set is still written as an
            // empty element and loads back as an empty set, not null.
            if (this.OutputQADifferences != null)
            {
                myXmlTextWriter.WriteStartElement("OutputQADifferences");
                foreach (PKTestingQAError qaError in this.OutputQADifferences)
                {
                    // Each difference writes its own element, and loading collects only children
                    // named PKTestingQAError, so that is the name each one must write.
                    qaError.GetSerialization(myXmlTextWriter);
                }
                myXmlTextWriter.WriteEndElement();
            }
            #endregion

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// The string must hold a root element for LoadXml; that root is then read by the private
        /// overload.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            XmlDocument parentNode = new XmlDocument();
            parentNode.LoadXml(xml);

            this.LoadSerialization(parentNode.DocumentElement);
        }

        private void LoadSerialization(XmlNode rootNode)
        {
            // Clearing first means an element absent from the XML leaves its value at the default
            // rather than at the previous one.
            this.Clear();

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                {
                    continue;
                }

                switch (node.Name)
                {
                    case "SerializedLineItemMaster":
                        this.SerializedLineItemMaster = node.InnerText;
                        break;

                    case "ChangesXML":
                        this.ChangesXML = node.InnerText;
                        break;

                    case "IgnoreChangedPKData":
                        // bool.Parse throws on anything but "True" or "False" in any letter case;
                        // values read before the failure stay set.
                        this.IgnoreChangedPKData = bool.Parse(node.InnerText);
                        break;

                    case "SerializedConformanceRuleResults":
                        this.SerializedConformanceRuleResults = node.InnerText;
                        break;

                    case "ForCopy":
                        this.ForCopy = bool.Parse(node.InnerText);
                        break;

                    case "RunNomenclaturePKTest":
                        this.RunNomenclaturePKTest = bool.Parse(node.InnerText);
                        break;

                    case "SerializedNomenclaturePKTestData":
                        this.SerializedNomenclaturePKTestData = node.InnerText;
                        break;

                    case "CalculateQASnapshot":
                        this.CalculateQASnapshot = bool.Parse(node.InnerText);
                        break;

                    case "OutputQASnapshotSerialized":
                        this.OutputQASnapshotSerialized = node.InnerText;
                        break;

                    case "InputQASnapshotSerialized":
                        this.InputQASnapshotSerialized = node.InnerText;
                        break;

                    case "AnswerUnansweredQuestions":
                        this.AnswerUnansweredQuestions = bool.Parse(node.InnerText);
                        break;

                    case "OutputQADifferences":
                        this.OutputQADifferences = new HashSet<PKTestingQAError>();
                        // SelectNodes with a plain name matches only direct child elements of that
                        // name. Each parsed error goes into the set, where items equal by the
                        // type's Equals and GetHashCode collapse into one.
                        foreach (XmlNode childNode in node.SelectNodes("PKTestingQAError"))
                        {
                            PKTestingQAError qaError = new PKTestingQAError();
                            qaError.LoadSerialization(childNode);
                            this.OutputQADifferences.Add(qaError);
                        }
                        break;
                }
            }
        }
        #endregion Helper Serialization

    }
}

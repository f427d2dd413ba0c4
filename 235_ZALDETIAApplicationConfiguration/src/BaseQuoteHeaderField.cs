using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationConfiguration
{
	/// <summary>
	/// Header field settings read from one XML field node. Instances sort by Order only, so fields
	/// with equal Order compare as equal and keep no guaranteed relative position after a sort.
	/// </summary>
	public class BaseQuoteHeaderField : IComparable
	{
		/// <summary>
		/// Used when UseEnteredAnswerFromXMLPayload = false and the field has not been answered
		/// </summary>
		public bool DefaultUnanswered { get; protected set; }

		public bool RequiredOnSave { get; protected set; }

		public bool RequiredOnCertify { get; protected set; }

		public bool RequiredOnCashDeposit { get; protected set; }

		public BaseQuoteHeaderField()
		{
			Name = "";
			Visible = false;
			Order = 0;
			InternalName = "";
			Required = false;
			CheckForDuplicate = false;
			AllowCustom = false;
			Multiplier = false;
			VisibleToAllUsers = true;
			LockIfOrdered = false;
			ReadOnly = false;
			ReadOnlyExternal = false;
			ReadOnlySecurity = "";
			OverrideEditSecurity = "";
			DatabaseFieldName = "";
			DefaultAnswer = "";
			VisibleSecurity = "";
			LabelText = string.Empty;
			// int.MaxValue means no length limit until MaxLength is configured.
			MaxLength = int.MaxValue;
			// All bits set, so a field applies to every dealer client type unless the
			// configuration narrows it. A DealerClientTypes value that fails to parse leaves this
			// default in place.
			DealerClientTypes = unchecked((DealerClientTypeFlags)(-1));
			VisibleForQuoteTypes = string.Empty;
			ControlType = BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Text;
			ConfigurableList = string.Empty;
			RunProgrammingPoint = false;
			ValidationRegEx = string.Empty;
			// The PO-specific message is the default for every field, including fields that are
			// not the PO number.
			ValidationRegExErrorMessage = Strings.DefaultPOValidationRegExFailErrorMessage;
			DuplicateCheckIsHardStop = false;
			DefaultUnanswered = false;
			RequiredOnSave = false;
		}

		/// <summary>
		/// InternalName and Order are set after the default constructor runs, so they replace its
		/// empty and zero values.
		/// </summary>
		public BaseQuoteHeaderField(string internalName, int order)
			: this()
		{
			InternalName = internalName;
			Order = order;
		}

		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="copyFrom"></param>
		public BaseQuoteHeaderField(BaseQuoteHeaderField copyFrom)
		{
			// This constructor does not chain to the default constructor, so every property must
			// be assigned in CopyFrom. A property added to the class but left out of CopyFrom
			// stays at its type default in copies.
			CopyFrom(copyFrom);
		}

		/// <summary>
		/// The field is only generally visible to the user if their relevant settings allow it
		/// This attribute allows fields to have extra limits on visibility regardless of these settings
		/// </summary>
		public string VisibleSecurity { get; protected set; }

		/// <summary>
		/// The values that are used here are the CompanyConfiguration - Title field -
		/// mostly a label or name for what the field is here.
		/// </summary>
		public string Name { get; protected set; }
		/// <summary>
		/// Is this field visible to users
		/// </summary>
		public bool Visible { get; protected set; }
		/// <summary>
		/// Display order
		/// </summary>
		public int Order { get; protected set; }

		/// <summary>
		/// Internal name of the field
		/// </summary>
		public string InternalName { get; protected set; }
		/// <summary>
		/// Is this field required  
		/// </summary>
		public bool Required { get; protected set; }

		public bool VisibleToAllUsers { get; protected set; }

		public bool CheckForDuplicate { get; protected set; }
		/// <summary>
		/// If DuplicateCheck has found a previous quote the PO number will be rejected
		/// </summary>
		public bool DuplicateCheckIsHardStop { get; protected set; }

		/// <summary>
		/// True if the Questions enabled by answers to this field (if any) should be considered
		/// unanswered when the value is customized (doesn't match the enabling answer or its
		/// numeric equivelant).
		/// </summary>
		public bool AllowCustom { get; protected set; }

		public bool Multiplier { get; protected set; }

		public bool ReadOnly { get; protected set; }
		public bool ReadOnlyExternal { get; protected set; }
		/// <summary>
		/// This is the additional security point for this field that allows/prevents editting based on an additional security point
		/// </summary>
		public string ReadOnlySecurity { get; protected set; }

		/// <summary>
		/// The external web user and internal users can have the security point needed to make a readonly value editable.
		/// This indicates the security point name, or a comma delimited list of security names if multiple security points need to override.
		/// </summary>
		public string OverrideEditSecurity { get; protected set; }

		/// <summary>
		/// This value is locked based on the QuoteOrdered property of NcpQuote
		/// </summary>
		public bool LockIfOrdered { get; protected set; }

		/// <summary>
		/// Name of the database field
		/// </summary>
		public string DatabaseFieldName { get; protected set; }
		/// <summary>
		/// The default value.
		/// </summary>
		public string DefaultAnswer { get; protected set; }

		/// <summary>
		/// Label text
		/// </summary>
		public string LabelText { get; protected set; }
		/// <summary>
		/// The maximum length of the user entered data
		/// </summary>
		public int MaxLength { get; protected set; }
		public DealerClientTypeFlags DealerClientTypes { get; protected set; }

		#region IComparable Members

		public int CompareTo(object obj)
		{
			// A null argument or an object of another type throws here instead of sorting first or
			// last.
			BaseQuoteHeaderField c = (BaseQuoteHeaderField)obj;
			if (c.Order < Order)
				return 1;
			else if (c.Order > Order)
				return -1;
			else
				return 0;
		}

		#endregion

		public string VisibleForQuoteTypes { get; protected set; }

		/// <summary>
		/// Control type
		/// </summary>
		public BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes ControlType { get; protected set; }

		/// <summary>
		/// List of options to choose from in a combo box
		/// </summary>
		public string ConfigurableList { get; protected set; }

		/// <summary>
		/// Only set to true on the PoNumber field.  Signifies the End User PO Number should be run through various
		/// programming point checks when entered, commonly IVA EM42 registration number checks
		/// </summary>
		public bool RunProgrammingPoint { get; protected set; }

		/// <summary>
		/// Regular expression to validate the data using .NET regular expressions
		/// </summary>
		public string ValidationRegEx { get; protected set; }

		/// <summary>
		/// Set when ValidationRegEx fails
		/// </summary>
		public string ValidationRegExErrorMessage { get; protected set; }

		

		/// <summary>
		/// Populates the local properties with the ones from the copyFrom object by value
		/// </summary>
		/// <param name="copyFrom"></param>
		protected void CopyFrom(BaseQuoteHeaderField copyFrom)
		{
			// Keep this list in step with the property list. It covers every settable property,
			// including the three Required variants and DefaultUnanswered.
			AllowCustom = copyFrom.AllowCustom;
			CheckForDuplicate = copyFrom.CheckForDuplicate;
			ConfigurableList = copyFrom.ConfigurableList;
			ControlType = copyFrom.ControlType;
			DatabaseFieldName = copyFrom.DatabaseFieldName;
			DealerClientTypes = copyFrom.DealerClientTypes;
			DefaultAnswer = copyFrom.DefaultAnswer;
			DefaultUnanswered = copyFrom.DefaultUnanswered;
			DuplicateCheckIsHardStop = copyFrom.DuplicateCheckIsHardStop;
			InternalName = copyFrom.InternalName;
			LabelText = copyFrom.LabelText;
			LockIfOrdered = copyFrom.LockIfOrdered;
			MaxLength = copyFrom.MaxLength;
			Multiplier = copyFrom.Multiplier;
			Name = copyFrom.Name;
			Order = copyFrom.Order;
			OverrideEditSecurity = copyFrom.OverrideEditSecurity;
			ReadOnly = copyFrom.ReadOnly;
			ReadOnlyExternal = copyFrom.ReadOnlyExternal;
			ReadOnlySecurity = copyFrom.ReadOnlySecurity;
			Required = copyFrom.Required;
			RequiredOnCashDeposit = copyFrom.RequiredOnCashDeposit;
			RequiredOnCertify = copyFrom.RequiredOnCertify;
			RequiredOnSave = copyFrom.RequiredOnSave;
			RunProgrammingPoint = copyFrom.RunProgrammingPoint;
			ValidationRegEx = copyFrom.ValidationRegEx;
			ValidationRegExErrorMessage = copyFrom.ValidationRegExErrorMessage;
			Visible = copyFrom.Visible;
			VisibleForQuoteTypes = copyFrom.VisibleForQuoteTypes;
			VisibleSecurity = copyFrom.VisibleSecurity;
			VisibleToAllUsers = copyFrom.VisibleToAllUsers;
		}

		/// <summary>
		/// Load the configuration fields that identify the power search field in nCP
		/// These are in the header areas around where User/Buyer/Quote Ref etc are entered
		/// </summary>
		/// <param name="node"></param>
		internal void LoadStandardField(XmlNode node)
		{
			// Visible and Name are the two mandatory children. Their presence is tracked
			// separately so the checks after the loop can reject a field that lacks them.
			bool bFoundVisible = false;
			string foundName = null;

			foreach (XmlNode n in node.ChildNodes)
			{
				if (n.NodeType == XmlNodeType.Element)
				{
					switch (n.Name)
					{
						case "Visible":
							{
								// Boolean.Parse accepts only "True" or "False" in any letter case,
								// with surrounding whitespace. Any other text, including an empty
								// element, throws and aborts the load.
								Visible = Boolean.Parse(n.InnerText);
								bFoundVisible = true;
								break;
							}
						case "Name":
							{
								// Name is stored without trimming. A whitespace-only Name passes
								// the later IsNullOrEmpty check.
								foundName = n.InnerText;
								Name = foundName;
								break;
							}
						case "Required":
							{
								Required = Boolean.Parse(n.InnerText);
								break;
							}
						case "VisibleToAllUsers":
							{
								VisibleToAllUsers = Boolean.Parse(n.InnerText);
								break;
							}
						case "CheckForDuplicate":
							{
								CheckForDuplicate = Boolean.Parse(n.InnerText);
								break;
							}
						case "DuplicateCheckIsHardStop":
							DuplicateCheckIsHardStop = Boolean.Parse(n.InnerText);
							break;
						case "AllowCustom":
							{
								AllowCustom = Boolean.Parse(n.InnerText);
								break;
							}
						case "Multiplier":
							{
								Multiplier = Boolean.Parse(n.InnerText);
								break;
							}
						case "LockIfOrdered":
							{
								LockIfOrdered = Boolean.Parse(n.InnerText);
								break;
							}
						case "ReadOnly":
							{
								ReadOnly = Boolean.Parse(n.InnerText);
								break;
							}
						case "ReadOnlyExternal":
							{
								ReadOnlyExternal = Boolean.Parse(n.InnerText);
								break;
							}
						case "ReadOnlySecurity":
							ReadOnlySecurity = n.InnerText.Trim();
							break;
						case "OverrideEditSecurity":
							OverrideEditSecurity = n.InnerText.Trim();
							break;
						case "DatabaseFieldName":
							{
								// DatabaseFieldName is the only string stored untrimmed, so
								// surrounding whitespace in the XML is kept.
								DatabaseFieldName = n.InnerText.ToString();
								break;
							}
						case "DefaultAnswer":
							{
								DefaultAnswer = n.InnerText.Trim();
								break;
							}
						case "VisibleSecurity":
							VisibleSecurity = n.InnerText.Trim();
							break;
						case "LabelText":
							LabelText = n.InnerText.Trim();
							break;
						case "MaxLength":
							int temp = 0;
							// A MaxLength that is not an integer is ignored and the previous value
							// stays. continue moves to the next child node; it does not leave the
							// switch by break.
							if (!int.TryParse(n.InnerText.Trim(), out temp))
								continue;
							MaxLength = temp;
							break;
						case "DealerClientTypes":
							try
							{
								// Enum.Parse accepts a comma-separated list of flag names or a
								// number. Names are case-sensitive here.
								DealerClientTypes = (DealerClientTypeFlags)Enum.Parse(typeof(DealerClientTypeFlags), n.InnerText);
							}
							catch
							{
								//This has been set to default of all. If there is error in configuration it does not throw error .
							}
							break;
						case "VisibleForQuoteTypes":
							VisibleForQuoteTypes = n.InnerText.Trim();
							// Every occurrence of "Normal" is replaced, including inside longer
							// quote type names.
							VisibleForQuoteTypes = VisibleForQuoteTypes.Replace("Normal", "None");  //Future proofing
							break;
						case "ValidationRegEx":
							ValidationRegEx = n.InnerText.Trim();
							break;
						case "ValidationRegExErrorMessage":
							ValidationRegExErrorMessage = n.InnerText.Trim();
							break;
						case "DefaultUnanswered":
							DefaultUnanswered = Boolean.Parse(n.InnerText);
							break;
						case "RequiredOnSave":
							RequiredOnSave = Boolean.Parse(n.InnerText);
							break;
						case "RequiredOnCertify":
							RequiredOnCertify = Boolean.Parse(n.InnerText);
							break;
						case "RequiredOnCashDeposit":
							RequiredOnCashDeposit = Boolean.Parse(n.InnerText);
							break;

					}
				}
			}

			// The checks run only after every child has been read, so Visible and Name may appear
			// in any order.
			if (!bFoundVisible)
				throw new Exception("Visible field not specified for the " + InternalName + " Base Quote Header field");
			if (string.IsNullOrEmpty(foundName))
				throw new Exception("Name field not specified for the " + InternalName + " Base Quote Header field");
		}

		/// <summary>
		/// Load the configurable header fields
		/// These are the ones that are added at the bottom of the page
		/// </summary>
		/// <param name="node"></param>
		internal void LoadConfigurableField(XmlNode node)
		{
			bool bFoundVisible = false;
			string foundName = null;

			foreach (XmlNode n in node.ChildNodes)
			{
				if (n.NodeType == XmlNodeType.Element)
				{
					switch (n.Name)
					{
						case "Visible":
							{
								Visible = Boolean.Parse(n.InnerText);
								bFoundVisible = true;
								break;
							}
						case "Name":
							{
								foundName = n.InnerText;
								Name = foundName;
								break;
							}
						case "Required":
							{
								Required = Boolean.Parse(n.InnerText);
								break;
							}
						case "VisibleToAllUsers":
							{
								VisibleToAllUsers = Boolean.Parse(n.InnerText);
								break;
							}
						case "ReadOnly":
							{
								ReadOnly = Boolean.Parse(n.InnerText);
								break;
							}
						case "ReadOnlyExternal":
							{
								ReadOnlyExternal = Boolean.Parse(n.InnerText);
								break;
							}
						case "ReadOnlySecurity":
							ReadOnlySecurity = n.InnerText.Trim();
							break;
						case "OverrideEditSecurity":
							OverrideEditSecurity = n.InnerText.Trim();
							break;
						case "DefaultAnswer":
							{
								DefaultAnswer = n.InnerText.Trim();
								break;
							}
						case "VisibleSecurity":
							VisibleSecurity = n.InnerText.Trim();
							break;
						case "LabelText":
							LabelText = n.InnerText.Trim();
							break;
						case "MaxLength":
							{
								int temp = 0;
								if (!int.TryParse(n.InnerText.Trim(), out temp))
									continue;
								MaxLength = temp;
								break;
							}
						case "DealerClientTypes":
							try
							{
								DealerClientTypes = (DealerClientTypeFlags)Enum.Parse(typeof(DealerClientTypeFlags), n.InnerText);
							}
							catch
							{
								//This has been set to default of all. If there is error in configuration it does not throw error .
							}
							break;
						case "ControlType":
							// Matching is case-sensitive. An unknown value leaves ControlType at
							// its earlier value, which is Text by default.
							switch (n.InnerText.Trim())
							{
								case "Text":
									ControlType = BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Text;
									break;
								case "ComboBox":
									ControlType = BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.ComboBox;
									break;
								case "DatePicker":
									ControlType = BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.DatePicker;
									break;
								case "Currency":
									ControlType = BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Currency;
									break;
								case "Checkbox":
									ControlType = BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Checkbox;
									break;
								case "Button":
									ControlType = BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Button;
									break;
							}
							break;
						case "ConfigurableList":
							ConfigurableList = n.InnerText.Trim();
							break;
						case "VisibleForQuoteTypes":
							VisibleForQuoteTypes = n.InnerText.Trim();
							VisibleForQuoteTypes = VisibleForQuoteTypes.Replace("Normal", "None");  //Future proofing
							break;
						case "RunProgrammingPoint":
							RunProgrammingPoint = Boolean.Parse(n.InnerText);
							break;
						case "DefaultUnanswered":
							DefaultUnanswered = Boolean.Parse(n.InnerText);
							break;
						case "RequiredOnSave":
							RequiredOnSave = Boolean.Parse(n.InnerText);
							break;
						case "RequiredOnCertify":
							RequiredOnCertify = Boolean.Parse(n.InnerText);
							break;
						case "RequiredOnCashDeposit":
							RequiredOnCashDeposit = Boolean.Parse(n.InnerText);
							break;
					}
				}
			}

			if (!bFoundVisible)
				throw new Exception("Visible field not specified for the " + InternalName + " Base Quote Header field");
			if (string.IsNullOrEmpty(foundName))
				throw new Exception("Name field not specified for the " + InternalName + " Base Quote Header field");
		}
	}
}

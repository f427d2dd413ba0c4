/*
 * Converts unit configuration XML and bill of materials XML into line item option rows, one
 * DataRow per question and answer, which the data access object saves in batches. The public entry
 * points delete a line's old options once, clone a cached schema and walk the XML recursively.
 * Every value passes through the AddLineItemOption overload chain. With UseBOMSpecificTables, BOMs
 * go instead to assembly, instruction, routing and part tables, linked by negative temporary IDs
 * from static counters. Window, window set, glass, sub unit and mull numbers are running counters
 * passed by ref, so the order in which nodes are visited decides the numbers written.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Xml;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.RemoteDataAccessSQL;

namespace WeltaRia.LineItemOptions
{
	/// <summary>
	/// Holds only static members, so the BOM ID counters and the image cache are shared by every
	/// caller in the process. The public methods are the entry points; the private ones are the XML
	/// walkers and the row builders they call.
	/// </summary>
	public static class LineItemOptions
	{
		#region Constants
		/// <summary>
		/// These question group names are used for rows that have no question group of their own in
		/// the XML: extra window data, template attributes, mull data and unit relationships.
		/// </summary>
		private const string WINDOW_DATA = "Window Data";
        private const string TEMPLATES = "Templates";
        private const string MULLS = "Mulls";
        private const string UNITRELATIONSHIPS = "Unit Relationships";

		#endregion

		/// <summary>
		/// Selects which brand database lookup AddQuestions asks for when it fills backend names.
		/// Window, Wrapping and GrilleApp each map to a lookup type. WindowsetLayout has no case in
		/// that switch, so questions of that type get no database lookup.
		/// </summary>
		public enum BackendQuestionType
		{
			Window = 0,
			Wrapping = 1,
			GrilleApp = 2,
			WindowsetLayout = 3
		}

		//The next BOM ID to use - used when saving to the new BOM schema
		private static long m_iNextAssemblyID	= 0;

		//The next part ID to use - used when saving to the new BOM schema
		private static long m_iNextPartID		= 0;

		//Cache to store the Hashcode which is read from the DataBase for the LineItems
		static Dictionary<Guid,byte[]> m_CacheLineItemImageHashCode		= new Dictionary<Guid,byte[]>();

		#region Bom related methods
		
		/// <summary>
		/// Each child of the CommonBOMS node is expected to hold a multilevelbom element; a child
		/// without one passes null, which ProcessMultiLevBOMNode ignores. isCommonBOM is true, so
		/// the group name is "Common BOM" unless UseBOMNameForCommonBOMGroupName is set, and
		/// instructions are written at once rather than collected first.
		/// </summary>
		private static void ProcessCommonBOM(XmlNode commonBOMsNode, Guid lineItemID, ref DataTable dtLIOptions, LineItemOptionsConfig Config,int quoteStatus)
		{
			foreach (XmlNode commonBom in commonBOMsNode.ChildNodes)
			{
				ProcessMultiLevBOMNode(commonBom.SelectSingleNode("multilevelbom"), lineItemID, ref dtLIOptions,  Config, null, true, quoteStatus);
			}
		}

		/// <summary>
		/// Walks a multi-level BOM depth first. A node's own instructions, extra data, routings and
		/// parts are written before any child under multilevelboms, so rows appear parent first. A
		/// child gets its group name from its own name element, not joined to its parent's name,
		/// and "Common BOM" is used when it has no name element.
		/// </summary>
		private static void ProcessMultiLevBOMNode(XmlNode parentMultLevBom, Guid lineItemID, ref DataTable dtLIOptions,
													LineItemOptionsConfig config, BomInstructionDataList bomData, bool isCommonBOM, int quoteStatus)
		{
			string assemblyGroup;

			if (parentMultLevBom != null)
			{
				//Get the name of the assembly to use for the LI option group
                if ((isCommonBOM == false) || config.UseBOMNameForCommonBOMGroupName == true)
                    //only for non-common boms or when configured to use BOM name for common boms
                    if (parentMultLevBom.SelectSingleNode("name") != null)
					    assemblyGroup = parentMultLevBom.SelectSingleNode("name").InnerText; 
                    else
                        assemblyGroup = "Common BOM";
                else
                    assemblyGroup = "Common BOM";

				// bomData is always passed as null here, so each assembly starts with a fresh
				// instruction list. Window, window set or glass numbers set by a parent's
				// instructions do not carry over into its children.
				ProcessMultiLevBOMData(parentMultLevBom, assemblyGroup, lineItemID, ref dtLIOptions, config, null, isCommonBOM, quoteStatus);
				
				//Recurive call
				XmlNode multipleLevelBOMs = parentMultLevBom.SelectSingleNode("multilevelboms");

				if (multipleLevelBOMs != null)
				{
					foreach (XmlNode multiLevBom in multipleLevelBOMs.ChildNodes)
					{
						ProcessMultiLevBOMNode(multiLevBom, lineItemID, ref dtLIOptions,  config, bomData, isCommonBOM, quoteStatus);
					}
				}
			}
			
		}

		/// <summary>
		/// Writes the rows of one assembly. For a non-common assembly, the instructions are first
		/// gathered into bomData so that special instructions such as WINDOW NUMBER set the numbers
		/// of every row, wherever they appear in the list; only then are the rows written. Common
		/// assemblies skip that step and write each instruction at once with the numbers of an
		/// empty list. Extra fields and routings follow, each behind its own config flag. Parts are
		/// always processed, and they get the glass number only when GetGlassNumberFromInstruction
		/// is set; otherwise they get 0.
		/// </summary>
		private static void ProcessMultiLevBOMData(XmlNode parentMultLevBom, string groupName, Guid lineItemID, ref DataTable dtLIOptions,	LineItemOptionsConfig config,
													BomInstructionDataList bomData, bool isCommonBOM, int quoteStatus)
		{
			// Each element name here is also the question text of the row that AddExtraBOMData
			// writes. Renaming a constant therefore changes both the element that is read and the
			// question that is stored.
			const string BOM_ASSEMBLY_TYPE = "bomassemblytype";
			const string BOM_ASSEMBLY_VALUE = "value";
			const string BOM_SPECIAL_ORDER = "specialorder";
			const string BOM_PURCHASED = "purchased";
			const string BOM_RUSH = "rush";
			const string BOM_REFERENCE_ID = "referenceid";
			const string BOM_GROUP = "group";
			const string BOM_PART_NUMBER = "partnumber";
			const string BOM_WAREHOUSE_LOCATION = "warehouselocation";
			const string BOM_DESCRIPTION = "description";
			const string BOM_ROUTING_CODE = "routecode";
			const string BOM_MACHINE = "machine";
			//Routing constants
			const string ROUTING_ID = "id";
			const string ROUTING_DESCRIPTION = "description";
			const string ROUTING_CAPACITY_USED = "capacityused";
			const string ROUTING_USE_ASSEMBLY_COUNT = "useassemblycount";
			const string ROUTING_MAX_CAPACITY = "maxcapacity";
			const string ROUTING_SEQUENCE = "Sequence";
			const string ROUTING_PIECES_PER_HOUR = "PiecesPerHour";
			const string ROUTING_DEPT = "Dept";
			const string ROUTING_CENTER = "Center";
			const string ROUTING_MACHINE = "Machine";
			const string ROUTING_DICT = "Dict";
			const string ROUTING_RESOURCE = "Resource";
			const string ROUTING_NUM_SHIFTS = "NumShifts";
			const string ROUTING_SETUP_HOURS = "SetupHours";
			const string ROUTING_OPTIONAL = "Optional";
			const string ROUTING_LEAD_TIME = "LeadTime";
			const string ROUTING_CREW = "Crew";
			const string ROUTING_WAREHOUSE = "Warehouse";
			const string ROUTING_EST_TIME = "EstTime";
			const string ROUTING_LABOR_CODE = "LaborCode";
			const string ROUTING_LABOR_TIME = "LaborTime";

			string sTemp;
			bool isDefaultDataTable = false;
			int glassNumber = 0;

			// A list passed in that already has items is reused as is. Otherwise a fresh list is
			// made, and the collect-then-write mode is chosen for non-common assemblies. The
			// parameter is not passed by ref, so the new list is seen only by this call and the
			// helpers it hands the list to.
			if (bomData == null || bomData.Count == 0)
			{
				bomData = new BomInstructionDataList();

				//If this assembly is not common and there was no bom data passed in then we will use the same datatable
				isDefaultDataTable = !isCommonBOM;
			}

			// With GetGlassNumberFromAssemblyName set, an assembly named "DLO 32" gives glass
			// number 32 for its rows. Common assemblies keep 0.
			if (!isCommonBOM && config.GetGlassNumberFromAssemblyName)
				glassNumber = GetGlassNumberFromName(groupName);
			
			XmlNode instructions = parentMultLevBom.SelectSingleNode("instructions");

			if (instructions != null)
			{
				string instructionName;
				string instructionValue;

				foreach (XmlNode instruction in instructions.ChildNodes)
				{
					// Both the name and the value children are read directly, so every instruction
					// element must contain them. An instruction with an empty name is dropped. One
					// with an empty value is dropped unless IncludeEmptyBOMInstructionValues is
					// set.
					instructionName = instruction.SelectSingleNode("name").InnerText;
					instructionValue = instruction.SelectSingleNode("value").InnerText;

					if (!string.IsNullOrEmpty(instructionName))
					{
						if (!string.IsNullOrEmpty(instructionValue) || config.IncludeEmptyBOMInstructionValues)
						{
							if (isDefaultDataTable)
							{
								AddToBomData(instructionName, instructionValue, config, instruction, ref bomData);
							}
							else
							{
								AddLineItemOption(bomData.WindowSetNumber, bomData.WindowNumber, glassNumber, groupName, instructionName, instructionValue,
													lineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, bomData.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlBom, 0, quoteStatus);
							}
						}
					}
				}
			}

			if (isDefaultDataTable)
			{
				
				// When the glass number comes from instructions, the GLASS NUMBER value gathered
				// above replaces any number taken from the assembly name. The extra-data and
				// routing rows below then use that number too.
				if (config.GetGlassNumberFromInstruction)
				{
					glassNumber = bomData.GlassNumber;
				}

				// The gathered instructions are written here, after every special instruction has
				// been applied to bomData.
				AddBomToLIOptions(bomData, groupName, lineItemID, ref dtLIOptions, quoteStatus, config);
			}

			
			//Save off additional BOM data if configured
			if (config.IncludeBOMOtherAssemblyData)
			{
				// Each call writes a row only when the element exists and has text. The last
				// argument names a value to leave out, compared without regard to case, so a
				// specialorder of "false" writes nothing while "True" writes a row.
				AddExtraBOMData(parentMultLevBom, BOM_ASSEMBLY_VALUE, bomData, glassNumber, groupName, lineItemID, dtLIOptions, null, quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_ASSEMBLY_TYPE, bomData, glassNumber, groupName, lineItemID, dtLIOptions, null, quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_SPECIAL_ORDER, bomData, glassNumber, groupName, lineItemID, dtLIOptions, "False", quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_PURCHASED, bomData, glassNumber, groupName, lineItemID, dtLIOptions, "False", quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_RUSH, bomData, glassNumber, groupName, lineItemID, dtLIOptions, "False", quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_REFERENCE_ID, bomData, glassNumber, groupName, lineItemID, dtLIOptions, null, quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_GROUP, bomData, glassNumber, groupName, lineItemID, dtLIOptions, null, quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_PART_NUMBER, bomData, glassNumber, groupName, lineItemID, dtLIOptions, null, quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_WAREHOUSE_LOCATION, bomData, glassNumber, groupName, lineItemID, dtLIOptions, null, quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_DESCRIPTION, bomData, glassNumber, groupName, lineItemID, dtLIOptions, null, quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_ROUTING_CODE, bomData, glassNumber, groupName, lineItemID, dtLIOptions, null, quoteStatus);
				AddExtraBOMData(parentMultLevBom, BOM_MACHINE, bomData, glassNumber, groupName, lineItemID, dtLIOptions, null, quoteStatus);
			}

			//Save off additional routing entries if configured
			if (config.IncludeBOMRoutingData)
			{
				XmlNode routingName;
				const string ROUTING_NAME = "name";
				// Each child of the routing element is one routing step. A routing without a name
				// is labelled "routing".
				XmlNode routing = parentMultLevBom.SelectSingleNode("routing");

				if (routing != null)
				{
					foreach (XmlNode theRouting in routing.ChildNodes)
					{
						routingName = theRouting.SelectSingleNode(ROUTING_NAME);

						if (routingName != null)
							sTemp = routingName.InnerText;
						else
							sTemp = "routing";
							
						// Each routing first gets a "Routing name" row under the assembly group.
						// Its fields then go under a subgroup made of the group,
						// BOMGroupNameDelimiter and the routing name. For example, group "Frame",
						// delimiter "-" and routing "Cut" give "Frame-Cut".
						AddLineItemOption(bomData.WindowSetNumber, bomData.WindowNumber, glassNumber, groupName, "Routing name", sTemp,
											lineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, bomData.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlBom, 0, quoteStatus);
											
						sTemp = groupName + config.BOMGroupNameDelimiter + sTemp;
											
						AddExtraBOMData(theRouting, ROUTING_ID, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_DESCRIPTION, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						// A value equal to the given exclude text writes no row: 0 for capacity,
						// time and labor fields, False for useassemblycount, and 1 for Sequence.
						AddExtraBOMData(theRouting, ROUTING_CAPACITY_USED, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, "0", quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_USE_ASSEMBLY_COUNT, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, "False", quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_MAX_CAPACITY, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, "0", quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_SEQUENCE, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, "1", quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_PIECES_PER_HOUR, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_DEPT, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_CENTER, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_MACHINE, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_DICT, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_RESOURCE, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_NUM_SHIFTS, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_SETUP_HOURS, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_OPTIONAL, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_LEAD_TIME, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_CREW, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_WAREHOUSE, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_EST_TIME, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, "0", quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_LABOR_CODE, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, "0", quoteStatus);
						AddExtraBOMData(theRouting, ROUTING_LABOR_TIME, 	bomData, glassNumber, sTemp, lineItemID, dtLIOptions, "0", quoteStatus);

					}
				}
			}

			//Save off parts BOM data
			ProcessPartsBom(parentMultLevBom.SelectSingleNode("parts"), lineItemID, ref dtLIOptions, bomData, groupName, (config.GetGlassNumberFromInstruction ? glassNumber : 0), config, quoteStatus);
		}

		/// <summary>
		/// Walks the Windows children. Each child is expected to have a BOMS element whose children
		/// each hold a multilevelbom; windows without BOMS are skipped. isCommonBOM is false, so
		/// these assemblies use their own names as groups and gather their instructions before
		/// writing.
		/// </summary>
		private static void ProcessWindowsBOM(XmlNode windowsNode, Guid lineItemID, ref DataTable dtLIOptions,  LineItemOptionsConfig Config,int quoteStatus)
		{
			XmlNode windows;
			foreach (XmlNode windowNode in windowsNode.ChildNodes)
			{
				windows = windowNode.SelectSingleNode("BOMS");

				if (windows != null)
				{
					foreach (XmlNode windowBom in windows.ChildNodes)
					{
						ProcessMultiLevBOMNode(windowBom.SelectSingleNode("multilevelbom"), lineItemID, ref dtLIOptions, Config, null, false, quoteStatus);
					}
				}
			}
		}

		/// <summary>
		/// Reads the number after the first space in a name that starts with "DLO", stopping at a
		/// second space if there is one. "DLO 32" gives 32. For "DLO 32 24x36" the spaces are at 3
		/// and 6, so Substring(3, 3) is " 32", trimmed to 32. A name that does not start with DLO,
		/// has no space, has a non-numeric number or is shorter than three characters (Substring
		/// throws) gives 0 through the empty catch.
		/// </summary>
		private static int GetGlassNumberFromName(string assemblyName)
		{
			int glassNumber = 0;
			
			//Try and get the glass number.  It will be attached to glass DLO's as the last part of the name like
			//DLO 32
			//If anything doesn't work quietly exit
			try
			{
				if (assemblyName.Substring(0,3) == "DLO")
				{
					int firstSpace = assemblyName.IndexOf(" ");
					if (firstSpace > -1)
					{
						int secondSpace = assemblyName.IndexOf(" ", firstSpace + 1);
						string numPart = "";
						if (secondSpace > -1)
						{
							//Found space used to delimit size - so go there
							int length = (secondSpace - firstSpace);
							if (length > -1)
							{
								numPart = assemblyName.Substring(firstSpace, (secondSpace - firstSpace)).Trim();
							}
						}
						else
						{
							//Couldn't find space used to delimit size - so end of name
							numPart = assemblyName.Substring(firstSpace).Trim();
						}
									
						if (numPart.Length > 0)
						{
							glassNumber = Convert.ToInt32(numPart);
						}
					}
				}
			}
			catch {}

			return glassNumber;
		}

		/// <summary>
		/// Writes each part's instructions and, if configured, its extra fields. A part whose id is
		/// GLASS takes its glass number from its value element with Convert.ToInt32, so that value
		/// must be numeric; other parts use the number passed in. With UsePartNameForPartsGroup,
		/// rows go under the group, the delimiter and the part id, and a repeated id within the
		/// same parts node gets a counter suffix.
		/// </summary>
		private static void ProcessPartsBom(XmlNode partsNode, Guid lineItemID, ref DataTable dtLIOptions, BomInstructionDataList bomData, string groupName, int glassNumber, LineItemOptionsConfig Config, int quoteStatus)
		{
			const string PART_ID = "id";
			const string PART_VALUE = "value";
			const string PART_SPECIAL_ORDER = "specialorder";
			const string PART_PURCHASED = "purchased";
			const string PART_WAREHOUSE_LOCATION = "warehouselocation";
			const string PART_DESCRIPTION = "description";
			const string PART_INSTRUCTIONS = "instructions";

			XmlNode instructions;
			string instructionName;
			string instructionValue;
            string gName = groupName;
            // Counts the part group names already used within this parts node. Keys are the base
            // names without any "(#n)" suffix, so each repeat increments the same entry.
            Dictionary<string,int> partsUsed = new Dictionary<string, int>();

			if (partsNode != null)
			{
				foreach (XmlNode part in partsNode.ChildNodes)
				{
					//Make sure part has an ID and it is a glass - save off the glass number
					int partGlassNumber = 0;
					partGlassNumber = glassNumber;

					XmlNode partId = part.SelectSingleNode(PART_ID);
					if (partId != null)
					{
						string partIdName = partId.InnerText.Trim();
						// GLASS matches in any letter case and with surrounding spaces, because
						// the id text is trimmed before it is upper-cased for the comparison.
						if (partIdName.ToUpper() == "GLASS") 
						{ 
							partGlassNumber = Convert.ToInt32(part.SelectSingleNode("value").InnerText);
						}

						//If part Name is empty make it readable
						if (String.IsNullOrEmpty(partIdName)) { partIdName = "UNKNOWN PART"; }

                        //Use part name alone or part name and assembly name for part instructions
                        if (Config.UsePartNameForPartsGroup)
                        {
                            // With group "Sash" and delimiter "-", the first GLASS part writes to
                            // "Sash-GLASS" and stores count 1. The second raises the count to 2
                            // and writes to "Sash-GLASS (#2)", and a third writes to "Sash-GLASS
                            // (#3)".
                            gName = groupName + Config.BOMGroupNameDelimiter + partIdName;
                            if (partsUsed.ContainsKey(gName))
                            {
                                //the group already exists, add another count, and rename group
                                int idCount = partsUsed[gName];
                                idCount++;
                                partsUsed[gName] = idCount;
                                gName = gName + " (#" + idCount.ToString() + ")";
                            }
                            else
                            {
                                //adding new instructions named after the part
                                partsUsed.Add(gName, 1);
                            }
                        }
                    }

                    instructions = part.SelectSingleNode(PART_INSTRUCTIONS);

					if (instructions != null)
					{
						foreach (XmlNode instruction in instructions.ChildNodes)
						{
							instructionName = instruction.SelectSingleNode("name").InnerText;
							instructionValue = instruction.SelectSingleNode("value").InnerText;
							if (!string.IsNullOrEmpty(instructionName))
							{
								if (!string.IsNullOrEmpty(instructionValue) || Config.IncludeEmptyBOMInstructionValues)
								{
									AddLineItemOption(bomData.WindowSetNumber, bomData.WindowNumber, partGlassNumber, gName, instructionName, instructionValue,
														lineItemID, dtLIOptions,  Guid.Empty,  Guid.Empty, bomData.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlBom, 0, quoteStatus);
								}
							}
						}
					}

					// Extra part fields use the part's own glass number and group name.
					// specialorder and purchased equal to False, in any case, write nothing.
					if (Config.IncludeBOMOtherPartsData)
					{
						AddExtraBOMData(part, PART_VALUE, 	bomData, partGlassNumber, gName, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(part, PART_SPECIAL_ORDER, 	bomData, partGlassNumber, gName, lineItemID, dtLIOptions, "False", quoteStatus);
						AddExtraBOMData(part, PART_PURCHASED, 	bomData, partGlassNumber, gName, lineItemID, dtLIOptions, "False", quoteStatus);
						AddExtraBOMData(part, PART_WAREHOUSE_LOCATION, 	bomData, partGlassNumber, gName, lineItemID, dtLIOptions, null, quoteStatus);
						AddExtraBOMData(part, PART_DESCRIPTION, 	bomData, partGlassNumber, gName, lineItemID, dtLIOptions, null, quoteStatus);
					}
				}
			}
		}

		/// <summary>
		/// Writes one row whose question is the child element's name and whose answer is its inner
		/// text. A missing element writes nothing, and so does empty text. Text equal to
		/// excludeIfValue, ignoring case, is also left out. A null or empty excludeIfValue leaves
		/// nothing out.
		/// </summary>
		private static void AddExtraBOMData(XmlNode parentNode, string childNodeName, BomInstructionDataList bomData, int glassNumber,
											string groupName, Guid lineItemID, DataTable dtLIOptions, string excludeIfValue, int quoteStatus)
		{
			XmlNode node = parentNode.SelectSingleNode(childNodeName);
			if (node != null)
			{
				string nodeValue = node.InnerText;
				if (!string.IsNullOrEmpty(nodeValue))
				{
					if (string.IsNullOrEmpty(excludeIfValue) || (!excludeIfValue.ToUpper().Equals(nodeValue.ToUpper())))
					{
						AddLineItemOption(bomData.WindowSetNumber, bomData.WindowNumber,
							glassNumber, groupName, childNodeName, nodeValue,
							lineItemID, dtLIOptions, Guid.Empty, Guid.Empty, bomData.WindowSetID,
							(int)LOConstSQLXmlTypes.agcXmlBom, 0, quoteStatus);
					}
				}
			}
		}

		/// <summary>
		/// Sorts one gathered instruction. WINDOW NUMBER and WINDOWSET NUMBER only set bomData's
		/// numbers and are not kept as rows. WINDOW WSID sets WindowSetID and is also kept. GLASS
		/// NUMBER sets GlassNumber only when the glass number is not taken from the assembly name,
		/// and it is never kept. Any other name is kept with its XML node. Matching ignores case
		/// because of the upper-casing, while the kept row keeps the original spelling.
		/// </summary>
		private static void AddToBomData(string name, string value, LineItemOptionsConfig config, XmlNode instruction, ref BomInstructionDataList bomData)
		{
			BomInstructionData bomInstruction;

			//Some BOM instructions are special and force the window/window set or glass number to change
			string tempName = name.ToUpper();
			
			switch (tempName)
			{
				case "WINDOW NUMBER":
					// Convert.ToInt32 throws on non-numeric text, so these three instructions must
					// carry integers. GLASS NUMBER uses TryParse instead and falls back to 0.
					bomData.WindowNumber = Convert.ToInt32(value);
					break;
				case "WINDOWSET NUMBER":
					bomData.WindowSetNumber = Convert.ToInt32(value);
					break;
				case "WINDOW WSID":
					bomData.WindowSetID = Convert.ToInt32(value);

					bomInstruction = new BomInstructionData();
					bomInstruction.Name = name;
					bomInstruction.Value = value;

					bomData.Add(bomInstruction);
					break;
				case "GLASS NUMBER":
					// With a null config nothing is set, and the glass number instruction is
					// silently dropped.
					if (config != null && config.GetGlassNumberFromAssemblyName == false)
					{
						int bomGlassNumber = 0;

						int.TryParse(value, out bomGlassNumber);
					
						bomData.GlassNumber = bomGlassNumber;
					}
					break;
				default:
					bomInstruction = new BomInstructionData();
					bomInstruction.Name = name;
					bomInstruction.Value = value;

					if (instruction != null)
					{
						bomInstruction.Instruction = instruction;
					}

					bomData.Add(bomInstruction);
					break;
			}
		}

		/// <summary>
		/// Writes one row per gathered instruction. All rows share bomData's window set, window and
		/// window set ID. The glass number is bomData.GlassNumber when
		/// GetGlassNumberFromInstruction is set and 0 otherwise.
		/// </summary>
		private static void AddBomToLIOptions(BomInstructionDataList bomData, string groupName, Guid lineItemID, ref DataTable dtLIOptions, int quoteStatus, LineItemOptionsConfig config)
		{
			int glassNumber = 0;
			
			foreach (BomInstructionData bomInstruction in bomData)
			{
				if (config.GetGlassNumberFromInstruction)
				{
					glassNumber = bomData.GlassNumber;
				}
				
				AddLineItemOption(bomData.WindowSetNumber, bomData.WindowNumber,
									glassNumber, groupName, bomInstruction.Name, bomInstruction.Value,
									lineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, bomData.WindowSetID,
									(int)LOConstSQLXmlTypes.agcXmlBom, 0, quoteStatus);
			}
		}

		/// <summary>
		/// Extracts BOM data from the BOM XML in the passed in lines and saves it into the BOM specific tables
		/// </summary>
		/// <param name="lineItems"></param>
		/// <param name="LineItemOptionsConnectionInfo"></param>
		/// <param name="config"></param>
		/// <param name="BOMs"></param>
		public static void AddBomLineItemOptionsToAdditionalTables(List<LineItemToExtract> lineItems, LineItemOptionsDataAccess LineItemOptionsConnectionInfo, LineItemOptionsConfig config, out Dictionary<Guid, BomExtract> BOMs)
		{
			// This flag is set once a common BOM has been written. Unless
			// AllowMultipleCommonBOMForLineItems is on, only the first line in the batch whose XML
			// has a CommonBOMS node gets common BOM records.
			bool commonBOMProcessed = false;
			BOMs = new Dictionary<Guid, BomExtract>();

			//Delete records for the passed in lines
			List<Guid> gLineItemIDs = new List<Guid>();

			//get list of guids
			foreach (LineItemToExtract lineItem in lineItems)
			{
				// The ID list is built first so the delete below covers every line in one call,
				// before any line is processed. A line whose BOM XML later proves empty still
				// loses its earlier BOM records.
				gLineItemIDs.Add(lineItem.LineItemID);
			}

			//Delete all BOM records for passed in lines
			LineItemOptionsConnectionInfo.ParadigmMasterConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.DeleteBOMDataForLines(conn, config.CommandTimeOut, gLineItemIDs));

			// The counters are reset once per call, not per line, so temporary IDs keep counting
			// down across all lines of the batch: -1, -2 and so on for assemblies, and separately
			// for parts. AddAssemblyRecord uses the negative sign to tell a parent in this batch
			// from the top level.
			m_iNextAssemblyID = -1;
			m_iNextPartID = -1;
				
			//process each line item
			foreach (LineItemToExtract lineItem in lineItems)
			{
				Guid gLineItemID = lineItem.LineItemID;
				string xmlString;

				// XML carried on the extract item is used as is; it is fetched for the line only
				// when it is null or empty. An empty result skips the line, and malformed XML
				// makes LoadXml throw.
				if (string.IsNullOrEmpty(lineItem.BOMXML))
				{
					xmlString = LineItemOptionsConnectionInfo.CenterpointOrFENMEROConnection.ExecuteWithRetry(conn => RemoteDataAccessSQLStatic.GetBomXML(conn, config.CommandTimeOut, gLineItemID));
				}
				else
				{
					xmlString = lineItem.BOMXML;
				}

				if (xmlString.Length > 0)
				{
					XmlDocument xmlBomForLine = new XmlDocument();
				
					xmlBomForLine.LoadXml(xmlString);

					if (xmlBomForLine.DocumentElement != null)
					{
						// A fresh set of BOM tables is fetched for each line, filled by the
						// walkers below, and saved once for that line.
						DataSet dsBomTables = LineItemOptionsConnectionInfo.ParadigmMasterConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.GetBOMTables(conn, config.CommandTimeOut));
						BomExtract bomExtract = new BomExtract();

						if (config.AllowMultipleCommonBOMForLineItems || commonBOMProcessed == false)
						{
							XmlNode commonBomNode = xmlBomForLine.DocumentElement.SelectSingleNode("CommonBOMS");

							if (commonBomNode != null)
							{
								ProcessCommonBOMForAdditionalTables(commonBomNode, gLineItemID, config, ref dsBomTables);
								commonBOMProcessed = true;
							}
						}

						XmlNode xmlMgr = xmlBomForLine.DocumentElement.SelectSingleNode("Windows");

						if (xmlMgr != null)
						{
							ProcessWindowsBOMForAdditionalTables(xmlMgr, gLineItemID, config, ref dsBomTables);
						}

						LineItemOptionsConnectionInfo.ParadigmMasterConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.UpdateBOMTables(conn, config.CommandTimeOut, dsBomTables));

						//Add the new assembly ID's
						List<long> newAssemblyIDs = new List<long>();
						// After UpdateBOMTables returns, the AssemblyID of every row in the same
						// assemblies table is copied into the extract returned to the caller.
						DataTable dtBomAssemblies = dsBomTables.Tables["BomAssemblies"];
						DataColumn col = dtBomAssemblies.Columns["AssemblyID"];
						foreach (DataRow row in dtBomAssemblies.Rows)
						{
							newAssemblyIDs.Add((long)row[col]);
						}
						bomExtract.AssemblyIDs = newAssemblyIDs;

						// A line that appears twice in the list keeps the extract from its first
						// pass.
						if (!BOMs.ContainsKey(gLineItemID))
						{
							BOMs.Add(gLineItemID, bomExtract);
						}
					}
				}
			}
		}

		/// <summary>
		/// This is the same walk as ProcessCommonBOM, but it writes into the BOM tables. Each
		/// top-level assembly gets parent ID 0, which AddAssemblyRecord treats as having no parent.
		/// </summary>
		private static void ProcessCommonBOMForAdditionalTables(XmlNode commonBOMsNode, Guid lineItemID, LineItemOptionsConfig config, ref DataSet bomTables)
		{
			foreach (XmlNode commonBom in commonBOMsNode.ChildNodes)
			{
				
				ProcessMultiLevBOMNodeForAdditionalTables(commonBom.SelectSingleNode("multilevelbom"), lineItemID, 0, config, null, true, ref bomTables);
			}
		}

		/// <summary>
		/// This is the table-writing version of ProcessWindowsBOM. Window assemblies are not
		/// common, so their window, window set and glass numbers come from their own instructions.
		/// </summary>
		private static void ProcessWindowsBOMForAdditionalTables(XmlNode windowsNode, Guid lineItemID, LineItemOptionsConfig config, ref DataSet bomTables)
		{
			XmlNode windows;
			
			foreach (XmlNode windowNode in windowsNode.ChildNodes)
			{
				windows = windowNode.SelectSingleNode("BOMS");

				if (windows != null)
				{
					foreach (XmlNode windowBom in windows.ChildNodes)
					{
						ProcessMultiLevBOMNodeForAdditionalTables(windowBom.SelectSingleNode("multilevelbom"), lineItemID, 0,  config, null, false, ref bomTables);
					}
				}
			}
		}

		/// <summary>
		/// Inserts this assembly, then recurses into the children under multilevelboms, passing the
		/// new temporary ID as their parent. With the counter at -1, a tree A with child B gives A
		/// = -1 and B = -2, and B's ParentAssemblyID is -1. Parts are written before children and
		/// use their own counter.
		/// </summary>
		private static void ProcessMultiLevBOMNodeForAdditionalTables(XmlNode parentMultLevBom, Guid lineItemID, long parentAssemblyID,  LineItemOptionsConfig config,
														  BomInstructionDataList bomData, bool isCommonBOM, ref DataSet bomTables)
		{
			long curAssemblyID = 0;

			if (parentMultLevBom != null)
			{
				//Save off the assemblies common and normal BOM data
				curAssemblyID = ProcessAssembly(parentMultLevBom, lineItemID, parentAssemblyID, config, bomData, isCommonBOM, ref bomTables);

				//Process and child BOM's
				XmlNode multipleLevelBOMs = parentMultLevBom.SelectSingleNode("multilevelboms");

				if (multipleLevelBOMs != null)
				{
					foreach (XmlNode multiLevBom in multipleLevelBOMs.ChildNodes)
					{
						ProcessMultiLevBOMNodeForAdditionalTables(multiLevBom, lineItemID, curAssemblyID,  config, bomData, isCommonBOM, ref bomTables);
					}
				}
			}
			
		}

		/// <summary>
		/// Writes one assembly with its instructions, routings and parts, and returns its temporary
		/// ID. For a non-common assembly, instructions are gathered first so that WINDOW NUMBER and
		/// similar entries set the numbers on the assembly row; the rest are written once the row
		/// exists. An assembly without an instructions element gets no assembly row and returns 0.
		/// Its routings and parts are then written with parent 0, and its children are treated as
		/// top level.
		/// </summary>
		private static long ProcessAssembly(XmlNode parentMultLevBom, Guid lineItemID, long parentAssemblyID, LineItemOptionsConfig config, BomInstructionDataList bomData, bool isCommonBOM, ref DataSet bomTables)
		{
			bool isDefaultDataTable = false;
			long newAssemblyID = 0;

			if (bomData == null || bomData.Count == 0)
			{
				bomData = new BomInstructionDataList();

				//If this assembly is not common and there was no bom data passed in then we will use the same datatable
				isDefaultDataTable = !isCommonBOM;
			}

			XmlNode instructions = parentMultLevBom.SelectSingleNode("instructions");

			if (instructions != null)
			{
				string instructionName;
				string instructionValue;
				
				//Add any instructions in for shared assemblies
				if (isDefaultDataTable)
				{
					//Get all of the instructions
					foreach (XmlNode instruction in instructions.ChildNodes)
					{
						instructionName = instruction.SelectSingleNode("name").InnerText;
						instructionValue = instruction.SelectSingleNode("value").InnerText;

						if (!string.IsNullOrEmpty(instructionName))
						{
							if (!string.IsNullOrEmpty(instructionValue) || config.IncludeEmptyBOMInstructionValues)
							{
								//Needed to override certain BOM data before adding the information to the bomdata so we can
								//insert into the new tables with it
								AddToBomData(instructionName, instructionValue, config, instruction, ref bomData);
							}
						}
					}
				}

				//Add assembly row
				newAssemblyID = AddAssemblyRecord(parentMultLevBom, lineItemID, parentAssemblyID, bomData, ref  bomTables);

				// For common assemblies, each instruction is written straight away against the new
				// assembly ID. Special names such as WINDOW NUMBER are therefore stored as plain
				// instructions there.
				if (!isDefaultDataTable)
				{
					//Get the instructions and add it with the new assembly ID - Done after creating the record so we will have an ID to insert into the
					//new instructions table
					foreach (XmlNode instruction in instructions.ChildNodes)
					{
						instructionName = instruction.SelectSingleNode("name").InnerText;
						instructionValue = instruction.SelectSingleNode("value").InnerText;

						if (!string.IsNullOrEmpty(instructionName))
						{
							if (!string.IsNullOrEmpty(instructionValue) || config.IncludeEmptyBOMInstructionValues)
							{
								AddAssemblyInstruction(newAssemblyID, instructionName, instructionValue, instruction, ref  bomTables);
							}
						}
					}
				}
				
			}

			//Add bom data as assembly instructions for shared assemblies since we will have waited until all of the instructions were in bomData.  Doing this after the
			//assembly is in the DB so we have an assembly ID to make the instructions
			if (isDefaultDataTable)
			{
				// Gathered instructions are written only now because they need the assembly's ID.
				// Instructions used up by AddToBomData appear only as columns on the assembly row,
				// except WINDOW WSID, which is also written as an instruction.
				AddAssemblyInstructionsFromBOMData(bomData, newAssemblyID, ref  bomTables);
			}

			//Add routing records if there are any and they are configured to be used
			if (config.IncludeBOMRoutingData)
			{
				// Each child of the routing element becomes one routing row under this assembly.
				XmlNode routing = parentMultLevBom.SelectSingleNode("routing");

				if (routing != null)
				{
					foreach (XmlNode theRouting in routing.ChildNodes)
					{
						AddRoutingRecord(newAssemblyID, theRouting, ref bomTables);
					}
				}
			}
	
			//Process any parts
			ProcessPartsBom(parentMultLevBom.SelectSingleNode("parts"), newAssemblyID, config, ref bomTables);

			return newAssemblyID;
		}

		/// <summary>
		/// Inserts each part under the given assembly, then its instructions under the part's new
		/// temporary ID, using the same empty-name and empty-value rules as assembly instructions.
		/// Unlike the options version, this one has no GLASS handling and no group naming.
		/// </summary>
		private static void ProcessPartsBom(XmlNode partsNode, long parentAssemblyID, LineItemOptionsConfig config, ref DataSet bomTables)
		{
			string instructionName;
			string instructionValue;
			XmlNode instructions;
			if (partsNode != null)
			{
				foreach (XmlNode part in partsNode.ChildNodes)
				{
					
					long newPartID = AddPartRecord(part, parentAssemblyID, ref  bomTables);

					//Add part instructions
					instructions = part.SelectSingleNode("instructions");

					if (instructions != null)
					{
						foreach (XmlNode instruction in instructions.ChildNodes)
						{
							instructionName = instruction.SelectSingleNode("name").InnerText;
							instructionValue = instruction.SelectSingleNode("value").InnerText;
							if (!string.IsNullOrEmpty(instructionName))
							{
								if (!string.IsNullOrEmpty(instructionValue) || config.IncludeEmptyBOMInstructionValues)
								{
									AddPartInstruction(newPartID, instructionName, instructionValue, instruction, ref  bomTables);
								}
							}
						}
					}

					
				}
			}

		}

		/// <summary>
		/// Writes each gathered instruction with its original XML node, so the type attribute can
		/// still be read from it.
		/// </summary>
		private static void AddAssemblyInstructionsFromBOMData(BomInstructionDataList bomData, long assemblyID, ref DataSet bomTables)
		{
			foreach (BomInstructionData bomInstruction in bomData)
			{
				AddAssemblyInstruction(assemblyID, bomInstruction.Name, bomInstruction.Value,
										bomInstruction.Instruction, ref  bomTables);
			}
		}

		/// <summary>
		/// Adds one assembly row using the current counter value as its ID, then decrements the
		/// counter. The parent column is set only for negative parent IDs, which are this batch's
		/// temporary IDs; 0 from the top level leaves it unset. Name and description are cut to 100
		/// characters. Type, value and the flags are parsed with TryParse, so bad text becomes 0 or
		/// false, and SpecialOrder and Rush are written only when true.
		/// </summary>
		private static long AddAssemblyRecord(XmlNode assemblyBomNode, Guid lineItemID, long parentAssemblyID, BomInstructionDataList bomData, ref DataSet bomTables)
		{ 
			DataRow newBomAssembly;
			string sValue = "";
			double dTemp = 0;
			int iTemp = 0;
			bool bTemp = false;
			long newAssemblyID = m_iNextAssemblyID;

			//New bom table
			newBomAssembly = bomTables.Tables["BOMAssemblies"].NewRow();
			newBomAssembly["AssemblyID"] = newAssemblyID;
			newBomAssembly["lineItemID"] = lineItemID;
			
			//only add non-top level parent assembly IDs
			if (parentAssemblyID < 0) { newBomAssembly["ParentAssemblyID"] = parentAssemblyID; }
			
			newBomAssembly["Name"] = GetNodeData(assemblyBomNode, "name", 100);
			sValue = GetNodeData(assemblyBomNode, "bomassemblytype", 0);
			Int32.TryParse(sValue, out iTemp);
			newBomAssembly["Type"] = iTemp;
			sValue = GetNodeData(assemblyBomNode, "value", 0);
			double.TryParse(sValue, out dTemp);
			newBomAssembly["AssmValue"] = dTemp;
			sValue = GetNodeData(assemblyBomNode, "specialorder", 0);
			bool.TryParse(sValue, out bTemp);
			if (bTemp) { newBomAssembly["SpecialOrder"] = bTemp; }
			sValue = GetNodeData(assemblyBomNode, "rush", 0);
			bool.TryParse(sValue, out bTemp);
			if (bTemp) { newBomAssembly["Rush"] = bTemp; }
			sValue = GetNodeData(assemblyBomNode, "description", 100);
			if (!string.IsNullOrEmpty(sValue)) { newBomAssembly["Description"] = sValue; }

			// The window set, window and glass numbers come from the instructions gathered in
			// ProcessAssembly. For common assemblies the list is empty, so these stay at the
			// list's defaults.
			newBomAssembly["WindowSetNumber"] = bomData.WindowSetNumber;
			newBomAssembly["WindowNumber"] = bomData.WindowNumber;
			newBomAssembly["GlassNumber"] = bomData.GlassNumber;

			
			bomTables.Tables["BOMAssemblies"].Rows.Add(newBomAssembly);

			m_iNextAssemblyID--;

			return newAssemblyID;
		}

		/// <summary>
		/// The name is cut to 100 characters and the value to 2500. Type is read from the
		/// instruction's type child and written only when it parses to a positive number. A null
		/// instruction node gives an empty string from GetNodeData, so no type is written.
		/// </summary>
		private static void AddAssemblyInstruction(long parentAssemblyID, string name, string value, XmlNode instruction, ref DataSet bomTables)
		{
			DataRow newInstruction;
			int iTemp = 0;

			newInstruction = bomTables.Tables["BOMAssemblyInstructions"].NewRow();
			newInstruction["AssemblyID"] = parentAssemblyID;

			if (name.Length > 100) { name = name.Remove(100); }
			
			if (value.Length > 2500) { value = value.Remove(2500); }
			
			newInstruction["Name"] = name;
			newInstruction["InstructionValue"] = value;
			Int32.TryParse(GetNodeData(instruction, "type", 0), out iTemp);
			if (iTemp > 0) { newInstruction["Type"] = iTemp; }

			bomTables.Tables["BOMAssemblyInstructions"].Rows.Add(newInstruction);
		}

		/// <summary>
		/// The name is always written, cut to 100 characters and empty if missing. A description of
		/// up to 200 characters is written only when present. WorkCenterID comes from the id child,
		/// and WorkCenterID, Sequence and CapacityUsed are written only when they parse to a
		/// positive number. The Sequence lookup uses the capitalised element name.
		/// </summary>
		private static void AddRoutingRecord(long parentAssemblyID, XmlNode routingNode, ref DataSet bomTables)
		{
			DataRow newRouting;
			string sValue = "";
			int iTemp = 0;
			double dTemp = 0;

			newRouting = bomTables.Tables["BOMRoutings"].NewRow();
			newRouting["ParentAssmID"] = parentAssemblyID;
			sValue = GetNodeData(routingNode, "name", 100);
			newRouting["Name"] = sValue;
			sValue = GetNodeData(routingNode, "description", 200);
			if (!string.IsNullOrEmpty(sValue)) { newRouting["Description"] = sValue; }
			sValue = GetNodeData(routingNode, "id", 0);
			Int32.TryParse(sValue, out iTemp);
			if (iTemp > 0) { newRouting["WorkCenterID"] = iTemp; }
			sValue = GetNodeData(routingNode, "Sequence", 0);
			Int32.TryParse(sValue, out iTemp);
			if (iTemp > 0) { newRouting["Sequence"] = iTemp; }
			sValue = GetNodeData(routingNode, "capacityused", 0);
			double.TryParse(sValue, out dTemp);
			if (dTemp > 0) { newRouting["CapacityUsed"] = dTemp; }


			bomTables.Tables["BOMRoutings"].Rows.Add(newRouting);
		}

		/// <summary>
		/// Uses the same counter scheme as assemblies, with m_iNextPartID: the returned ID is the
		/// value before the decrement. Code comes from the id child, cut to 100 characters.
		/// PartValue is parsed with TryParse and becomes 0 on bad text. SpecialOrder is written
		/// only when true, and the description is cut to 200 characters.
		/// </summary>
		private static long AddPartRecord(XmlNode partNode, long parentAssemblyID, ref DataSet bomTables)
		{
			DataRow newPart;
			string sValue = "";
			double dTemp = 0;
			bool bTemp = false;
			long newPartID = m_iNextPartID;

			newPart = bomTables.Tables["BOMParts"].NewRow();
			newPart["PartID"] = newPartID;
			newPart["ParentAssmID"] = parentAssemblyID;
			newPart["Code"] = GetNodeData(partNode, "id", 100);
			sValue = GetNodeData(partNode, "value", 0);
			double.TryParse(sValue, out dTemp);
			newPart["PartValue"] = dTemp;
			sValue = GetNodeData(partNode, "specialorder", 0);
			bool.TryParse(sValue, out bTemp);
			if (bTemp) { newPart["SpecialOrder"] = bTemp; }
			sValue = GetNodeData(partNode, "description", 200);
			if (!string.IsNullOrEmpty(sValue)) { newPart["Description"] = sValue; }

			bomTables.Tables["BOMParts"].Rows.Add(newPart);

			m_iNextPartID--;

			return newPartID;
		}

		/// <summary>
		/// Follows the same rules as AddAssemblyInstruction, but the row is keyed to a part ID in
		/// the part instructions table.
		/// </summary>
		private static void AddPartInstruction(long partID, string name, string value, XmlNode instruction, ref DataSet bomTables)
		{
			DataRow newInstruction;
			int iTemp = 0;

			newInstruction = bomTables.Tables["BOMPartInstructions"].NewRow();
			newInstruction["PartID"] = partID;

			if (name.Length > 100) { name = name.Remove(100); }
			
			if (value.Length > 2500) { value = value.Remove(2500); }
			
			newInstruction["Name"] = name;
			newInstruction["InstructionValue"] = value;
			Int32.TryParse(GetNodeData(instruction, "type", 0), out iTemp);
			if (iTemp > 0) { newInstruction["Type"] = iTemp; }

			bomTables.Tables["BOMPartInstructions"].Rows.Add(newInstruction);
		}

		/// <summary>
		/// Returns the inner text of the named child, or an empty string when the parent or the
		/// child is missing. A maxSize of 0 or less means no limit. Otherwise the text is cut; for
		/// example, maxSize 100 keeps the first 100 characters of a 150-character name.
		/// </summary>
		private static string GetNodeData(XmlNode parentNode, string childNodeName, int maxSize)
		{
			string sValue = "";

			if (parentNode != null)
			{
				XmlNode node = parentNode.SelectSingleNode(childNodeName);
				if (node != null)
				{
					sValue = node.InnerText;

					if (!string.IsNullOrEmpty(sValue) 
						&& maxSize > 0)
					{
						if (sValue.Length > maxSize) { sValue = sValue.Remove(maxSize); }
					}
				}
			}

			return sValue;
		}
		#endregion


		#region line item options processing


		/// <summary>
		/// Reads the configurator type, brand and version for the first line item only, and uses
		/// the resulting brand connection for every line in the list. With no row, or an empty
		/// list, the three values stay -1. A row with a null BrandID gives brand 0 instead. The
		/// work itself is done by the overload that takes the connection.
		/// </summary>
		public static void AddLineItemOptions(List<Guid> lineItemIDs, 
												XmlDocument unitConfigXML, 
												LineItemOptionsDataAccess lineItemOptionsConnectionInfo, 
												LineItemOptionsConfig config, 
												int quoteStatus,
												ref bool deletedExistingLineItemOptions,
												ref DataTable lineItemOptionsSchema,
												ref SqlDataAdapter lineItemOptionsDataAdapter,
												ref BrandList allBrands,
												AdditionalLoggingInformation additionalInfo)
		{
			string LineItemCommandText;

			int configuratorType = -1;
			int brandID = -1;
			int PKVersion = -1;

			#region Retrieve line item data

			Guid lineItemId;

			if (lineItemIDs.Count > 0)
			{
				lineItemId = lineItemIDs[0];

				LineItemCommandText = "SELECT LineItems.ConfiguratorType, LineItemMaster.BrandID, LineItemMaster.PKVersion " +
					"FROM LineItems INNER JOIN LineItemMaster " +
					"ON LineItems.LineItemMasterID = LineItemMaster.LineItemMasterID " +
					"WHERE LineItems.LineItemID = @LineItemID";

				// The query takes the line item ID as a parameter, and only the first row of the
				// reader is used.
				lineItemOptionsConnectionInfo.CenterpointOrFENMEROConnection.ExecuteWithRetry(conn =>
				{
					SqlCommand cmdGetItemInfo = new SqlCommand(LineItemCommandText, conn);
					cmdGetItemInfo.Parameters.AddWithValue("@LineItemID", lineItemId);
					using (SqlDataReader rdrItem = cmdGetItemInfo.ExecuteReader())
					{
						if (rdrItem.Read())
						{
							if (rdrItem["ConfiguratorType"] != DBNull.Value)
							{
								configuratorType = System.Convert.ToInt32(rdrItem["ConfiguratorType"]);
							}
							if (rdrItem["BrandID"] != DBNull.Value)
							{
								brandID = Convert.ToInt32(rdrItem["BrandID"]);
							}
							else
							{
								brandID = 0;
							}
							if (rdrItem["PKVersion"] != DBNull.Value)
							{
								PKVersion = Convert.ToInt32(rdrItem["PKVersion"]);
							}
						}
					}
				});
			}
			#endregion
			#region Get the brand version connection

			// This is called even for an empty list, in which case all three values are -1.
			SqlConnection brandParadigmPlusVersionConnection = lineItemOptionsConnectionInfo.GetBrandParadigmPlusVersionConnection(PKVersion, configuratorType, brandID, ref allBrands);
			#endregion
			AddLineItemOptions(lineItemIDs, unitConfigXML, lineItemOptionsConnectionInfo, config, quoteStatus,
				brandParadigmPlusVersionConnection, ref deletedExistingLineItemOptions, ref lineItemOptionsSchema,
				ref lineItemOptionsDataAdapter, additionalInfo);
		}

		/// <summary>
		/// Deletes the lines' existing options unless the caller's flag says this was already done.
		/// It then loads the options schema and adapter, caching them through the ref parameters,
		/// fills a clone of that schema from the unit XML, and saves it in one call. Image export
		/// follows, whenever the quote status and method match the config. When additionalInfo is
		/// given, processing time and SQL time are measured and added to its totals.
		/// </summary>
		public static void AddLineItemOptions(
			List<Guid> lineItemIDs,
			XmlDocument unitConfigXML,
			LineItemOptionsDataAccess lineItemOptionsConnectionInfo,
			LineItemOptionsConfig config,
			int quoteStatus,
			SqlConnection brandParadigmPlusVersionConnection,
			ref bool deletedExistingLineItemOptions,
			ref DataTable lineItemOptionsSchema,
			ref SqlDataAdapter lineItemOptionsDataAdapter,
			AdditionalLoggingInformation additionalInfo
			)
		{
			//If processing is to be timed, create stopwatch objects
			Stopwatch processing = null;
			Stopwatch sqlTime = null;
			// Timing is active only when additionalInfo is passed. Both stopwatches are started
			// and stopped around each step, so they add up over all steps of this call.
			bool timing = additionalInfo != null;
			if (timing)
			{
				processing = new Stopwatch();
				sqlTime = new Stopwatch();
			}

			if (unitConfigXML != null && unitConfigXML.DocumentElement != null)
			{
				//Delete the existing options
				if (!deletedExistingLineItemOptions)
				{
					if (timing) { sqlTime.Start(); }
					// AddBomLineItemOptions takes the same ref flag. A caller that passes one
					// variable to both therefore deletes only once, and the second call keeps the
					// rows the first one saved.
					lineItemOptionsConnectionInfo.LineItemOptionsConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.DeleteLIOptions(conn, config.CommandTimeOut, lineItemIDs));
					if (timing) { sqlTime.Stop(); }

					deletedExistingLineItemOptions = true;
				}

				//Get the line item options table if needed
				if (lineItemOptionsSchema == null)
				{
					if (timing) { sqlTime.Start(); }
					// Lambdas cannot capture ref parameters, so the schema and adapter are copied
					// to locals, filled inside the lambda and copied back. A later call with the
					// same variables then skips the schema query.
					DataTable schemaTemp = lineItemOptionsSchema;
					SqlDataAdapter dataAdapterTemp = lineItemOptionsDataAdapter;
					lineItemOptionsConnectionInfo.LineItemOptionsConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.GetLIOptionsSchemaInformation(conn, config.CommandTimeOut, ref schemaTemp, ref dataAdapterTemp));
					lineItemOptionsSchema = schemaTemp;
					lineItemOptionsDataAdapter = dataAdapterTemp;
					if (timing) { sqlTime.Stop(); }
				}

				//Create the new datatable to use to hold the line item information
				DataTable dtLIOptions = lineItemOptionsSchema.Clone();

				//Process windows
				using (BrandParadigmPlusVersionDatabaseInfo brandParadigmPlusVersionDatabaseInfo = new BrandParadigmPlusVersionDatabaseInfo(brandParadigmPlusVersionConnection, BrandParadigmPlusVersionDatabaseInfoContext.Disconnected))
				{
					if (timing) { processing.Start(); }
					// Clone copies only the columns, so this batch starts with an empty table. The
					// brand database object is created disconnected, so the name lookups that run
					// during processing are loaded at once rather than deferred.
					ProcessLineItemOptions(lineItemIDs, unitConfigXML, config, quoteStatus, brandParadigmPlusVersionDatabaseInfo, dtLIOptions);
					if (timing) { processing.Stop(); }
				}

				//Save the information
				if (dtLIOptions.Rows.Count > 0)
				{
					// Nothing is sent when no rows were produced.
					if (timing) { sqlTime.Start(); }
					lineItemOptionsConnectionInfo.LineItemOptionsConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.UpdateLineItemOptions(conn, config.CommandTimeOut, dtLIOptions));
					if (timing) { sqlTime.Stop(); }
				}
			}

			// The image export runs even when the unit XML was null or had no root, as long as the
			// quote status matches and the method is not None.
			if (config.ExportLineItemImagesStatus == quoteStatus &&
			   config.ExportLineItemImagesMethod != (int)LineItemOptionsConfig.ExportLineItemImagesMethodType.None)
			{

				#region Add QuoteX Unit Drawings as elements

				string lineItems = string.Empty;

				foreach (Guid lItem in lineItemIDs)
				{
					// The IDs are joined with commas and the trailing comma is removed, so two IDs
					// give "id1,id2". An empty list leaves the string empty and skips the export.
					lineItems = lineItems + lItem.ToString() + ",";
				}
				if (lineItems.Length > 0)
				{
					lineItems = lineItems.Remove(lineItems.Length - 1);

					DataSet dtBomInstructions = new DataSet();
					if (timing) { sqlTime.Start(); }
					// The line item records for the whole batch are read in one call.
					dtBomInstructions = lineItemOptionsConnectionInfo.CenterpointOrFENMEROConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.GetLineItemRecords(conn, lineItems, config.CommandTimeOut));
					if (timing) { sqlTime.Stop(); }


					if (dtBomInstructions.Tables.Count > 0)
					{
						foreach (DataRow drLineItem in dtBomInstructions.Tables[0].Rows)
						{
							// Rows without a line item ID, hash code or check digit are skipped.
							if (drLineItem["LineItemID"] != DBNull.Value &&
								drLineItem["UnitDrawingHashCode"] != DBNull.Value &&
								drLineItem["UnitDrawingHashCodeCheckDigit"] != DBNull.Value)
							{
								if (timing) { processing.Start(); }
								Guid lineItemId = new Guid(drLineItem["LineItemID"].ToString());
								string sHashCode = drLineItem["UnitDrawingHashCode"].ToString();
								int iCheckDigit = Convert.ToInt32(drLineItem["UnitDrawingHashCodeCheckDigit"].ToString());


								// The image bytes are cached per line item in the static
								// dictionary, and nothing in this class removes entries. Later
								// calls for the same line in this process therefore reuse the
								// bytes loaded the first time.
								if (m_CacheLineItemImageHashCode.ContainsKey(lineItemId) == false)
								{
									//Get the image from Hash table and convert it into byte array
									byte[] fileBytes = lineItemOptionsConnectionInfo.CenterpointOrFENMEROConnection.ExecuteWithRetry(conn => LoadUnitDrawingHash(sHashCode, iCheckDigit, conn, config.CommandTimeOut));

									m_CacheLineItemImageHashCode.Add(lineItemId, fileBytes);
								}

								if (timing) { processing.Stop(); sqlTime.Start(); }
								lineItemOptionsConnectionInfo.CenterpointOrFENMEROConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.SaveLineItemUnitDrawingImageOverlay(conn, config, lineItemId, m_CacheLineItemImageHashCode[lineItemId]));
								if (timing) { sqlTime.Stop(); }
							}
						}
					}
				}
				#endregion
			}


			//Add additional timing information if applicable
			if (timing)
			{
				// The elapsed times are added, not assigned, so totals build up across calls that
				// share the same additionalInfo.
				additionalInfo.TotalProcessingTimeInMilliseconds += processing.ElapsedMilliseconds;
				additionalInfo.TotalSQLTimeInMilliseconds += sqlTime.ElapsedMilliseconds;
			}
		}

		/// <summary>
		/// Walks the unit XML in a fixed order, because later steps depend on earlier ones. Window
		/// groupings come first, to map windows, window sets and mulls to the selected line items.
		/// Next come all mulls, then each window set with its windows. Last come the mull,
		/// relationship and other window rows, which need the positions and units gathered in the
		/// window pass. Rows are only added to dtLIOptions; saving is left to the caller.
		/// </summary>
		public static void ProcessLineItemOptions(List<Guid> lineItemIDs, XmlDocument unitConfigXML, LineItemOptionsConfig config, int quoteStatus, BrandParadigmPlusVersionDatabaseInfo brandParadigmPlusVersionDatabaseInfo, DataTable dtLIOptions)
		{
			bool hasNewUnitXML = false;
			// A numeric Version attribute above 1 marks the newer XML, which carries display and
			// backend names itself, so database lookups are skipped. A missing attribute means the
			// older format, and a non-numeric one makes Convert throw.
			string unitXMLVersion = unitConfigXML.DocumentElement.GetAttribute("Version");
			if (string.IsNullOrEmpty(unitXMLVersion) == false && Convert.ToInt32(unitXMLVersion) > 1)
			{
				hasNewUnitXML = true;
			}

			// group numbers window sets from 1 in document order. window numbers windows from 1
			// across all window sets without resetting, so the first window of the second set
			// continues the count of the first set.
			int group = 1;
			int window = 1;
            XmlNode targetNode;
            WindowLineItemList windowLIs = new WindowLineItemList();
			WindowSetLineItemList windowSetLIs = new WindowSetLineItemList();
			MullLineItemList mullLineItemList = new MullLineItemList();

			#region Window Grouping Questions
			XmlNode windowGroupings = unitConfigXML.DocumentElement.SelectSingleNode("windowgroupings");
			
			if (windowGroupings != null)
			{
				bool includeMData = config.IncludeMullsWithNoLine;
				
				foreach (XmlNode winSetGrouping in windowGroupings.ChildNodes)
				{
					// Only groupings whose line item is in lineItemIDs contribute. Windows
					// belonging to other groupings later find no match and produce no rows.
					Guid lineItemId = new Guid(winSetGrouping.SelectSingleNode("id").Attributes[0].Value);
					//Process line items from selected lines
					if (lineItemIDs.Contains(lineItemId))
					{
						#region windows            
						//Collect the window line items of this grouping
						targetNode = winSetGrouping.SelectSingleNode("windows");
						// Each window listed in a selected grouping is tied to that grouping's
						// line item. The window set loop below writes window rows only for windows
						// found here.
						if (targetNode != null)
						{
							foreach(XmlNode nodeWindow in targetNode.ChildNodes)
							{
								WindowLineItem wli = new WindowLineItem();
								wli.LineItemID = lineItemId;
								wli.WindowID = new Guid(nodeWindow.SelectSingleNode("id").Attributes[0].Value);
								windowLIs.Add(wli);
							}
						}
						#endregion
						#region windowsets
						//Collect the window set line items of this grouping
						targetNode = winSetGrouping.SelectSingleNode("windowsets");
						// Each window set entry ties a window set ID to a line item. These entries
						// are used for window set dimensions and, by position, for the mull IDs
						// written by AddMullIDsByLocation.
						if (targetNode != null)
						{
							foreach (XmlNode wsNode in targetNode.ChildNodes)
							{
								WindowSetLineItem wsli = new WindowSetLineItem();
								wsli.LineItemID = lineItemId;
								wsli.WindowSetID = new Guid(wsNode.SelectSingleNode("id").Attributes[0].Value);
								windowSetLIs.Add(wsli);
							}
						}
						#endregion

						#region find line item id for default group of mulls if such group exists
						// Mull line items are collected from every selected grouping, so
						// AddMullInfo and the mull question rows can look up a line item by mull
						// ID.
						if (config.IncludeMullsData)
						{
							targetNode = winSetGrouping.SelectSingleNode("mulls");
							if (targetNode != null)
							{
								foreach (XmlNode nodeMull in targetNode.ChildNodes)
								{
									MullLineItem mli = new MullLineItem();
									mli.LineItemID = lineItemId;
									mli.MullID = new Guid(nodeMull.SelectSingleNode("id").Attributes[0].Value);
									mullLineItemList.Add(mli);
								}
							}
							// With IncludeMullsWithNoLine, the first selected grouping's line item
							// becomes the list's default line item. includeMData is then cleared
							// so later groupings do not replace it.
							if (includeMData)
							{
								mullLineItemList.DefaultLineItemID = lineItemId;
								includeMData = false;
							}
						}
						#endregion


						#region Window grouping questions
						if (config.IncludeWindowGroupingQuestionsData)
						{
							targetNode = winSetGrouping.SelectSingleNode("questiongroups");
							if (targetNode != null)
							{
								foreach (XmlNode questiongroup in targetNode.ChildNodes)
								{
									// The group's display name is the first attribute of its name
									// element. A backendname element is read only for the newer
									// XML.
									string questionGroupDisplayName = questiongroup.SelectSingleNode("name").Attributes[0].Value;
									string questionGroupBackendName = string.Empty;

									if (hasNewUnitXML && questiongroup.SelectSingleNode("backendname") != null)
									{
										questionGroupBackendName = questiongroup.SelectSingleNode("backendname").Attributes[0].Value;
									}

									// Questions use the Window lookup type by default, and
									// Wrapping when the grouping element itself is named
									// windowgrouping.
									LineItemOptions.BackendQuestionType questionType = BackendQuestionType.Window;
									
									//Determine what queries to use to access the data.
									if (targetNode.ParentNode.Name == "windowgrouping")
										questionType = BackendQuestionType.Wrapping;

									AddQuestions(questiongroup, questionGroupDisplayName, 0, 0, 0, lineItemId, dtLIOptions, 0, (int)LOConstSQLXmlTypes.agcXmlElem, 0, config, -1, questionType, brandParadigmPlusVersionDatabaseInfo, quoteStatus, questionGroupBackendName, hasNewUnitXML);
								}
							}
						}
						#endregion
					}
				}
			}
			#endregion

			#region Mulls

			// glassNumber is passed as GetMullData's mullNumber counter. It goes up once for each
			// new mull, first over the root mulls and then over each window set, so mull numbers
			// run on across all sets.
			int glassNumber = 0;
			MullDataList allMulls = null;
			if (config.IncludeMullsData)
			{
				//Get a list of all mulls by looking in the mulls grouping.  These Mulls are not attached to windowsets
				//This is because there are old line items with data that we don't want to delete
				//Use this list to make sure to get all mulls even from multiple windowsets, and to prevent duplicate processing
				XmlNode mullsNode = unitConfigXML.DocumentElement.SelectSingleNode("mulls");
				allMulls = new MullDataList();

				// Root-level mulls are read first, with window set number and ID 0. GetMullData
				// skips IDs already in allMulls, so a mull that is also listed under a window set
				// keeps these root values.
				GetMullData(mullsNode, ref glassNumber, ref allMulls, 0, 0, config, brandParadigmPlusVersionDatabaseInfo, dtLIOptions, mullLineItemList, quoteStatus, hasNewUnitXML);
			}

			#endregion

			WindowUnitList windowUnitList = null;
			if (config.IncludeUnitRelationshipsData || config.IncludeOtherWindowData)
			{
				//Create a final list of unit relationships
				windowUnitList = new WindowUnitList();
			}

			//Window sets now
			XmlNode xmlManagers = unitConfigXML.DocumentElement.SelectSingleNode("windowsets");

			if (xmlManagers != null)
			{
				foreach (XmlNode xmlManager in xmlManagers.ChildNodes)
				{
					// The window set's id is compared below with the WindowSetID of the grouping
					// entries; that is how the set finds its line item for dimensions. The wsname,
					// wsdisplayname and wsid elements must be present.
					Guid lineItemId = new Guid(xmlManager.SelectSingleNode("id").Attributes[0].Value);
					string wsBackendName = xmlManager.SelectSingleNode("wsname").Attributes["Value"].Value;
					string wsDisplayName = xmlManager.SelectSingleNode("wsdisplayname").Attributes["Value"].Value;
					int wsID = Convert.ToInt32(xmlManager.SelectSingleNode("wsid").Attributes[0].Value);

					#region Get the mull data
					if (config.IncludeMullsData)
					{
						GetMullData(xmlManager.SelectSingleNode("mulls"), ref glassNumber, ref allMulls, group, wsID, config, brandParadigmPlusVersionDatabaseInfo, dtLIOptions, mullLineItemList, quoteStatus, hasNewUnitXML);
                        // These rows are tied to the line item at index group - 1 in windowSetLIs.
                        // They match the right line item only when the groupings list window sets
                        // in the same order as the windowsets node.
                        AddMullIDsByLocation(xmlManager, group, window, windowSetLIs, dtLIOptions, wsID, quoteStatus);
                    }
					#endregion
					#region Other window information
					// Windows are walked only if some per-window data is enabled. Otherwise the
					// window counter does not advance for this set.
					if (config.IncludeQuestionsData || config.IncludeGlassData || 
						config.IncludeGlassGrilleData || config.IncludeGlassQuestionsData || 
						config.IncludeGrilleApplicationData || config.IncludeGrillePatternData || 
						config.IncludeMullsData || config.IncludeWindowSequenceIDData || config.IncludeUnitRelationshipsData)
					{
						XmlNode manWindows = xmlManager.SelectSingleNode("windows");

						foreach (XmlNode xmlWindow in manWindows.ChildNodes)
						{
							Guid windowId = new Guid(xmlWindow.SelectSingleNode("id").Attributes[0].Value);
                            AddMullIDsByLocation(xmlWindow, group, window, windowSetLIs, dtLIOptions, wsID, quoteStatus);

                            //Iterate through the windowLIs and find the one with the matching windowId so we can get the associated LineItemId
                            foreach (WindowLineItem windowLI in windowLIs)
                            {
                                if (windowLI.WindowID == windowId)
                                {
                                    int subUnitNumber = -1;
									int currentGlassNumber = 0;
									
                                    // subUnitNumber starts at -1 to mark a top-level window.
                                    // currentGlassNumber is the shared counter for sub unit types
                                    // treated as glass numbers, and it starts fresh for each
                                    // window.
                                    AddWindowNodeData(xmlWindow, config, windowLI, dtLIOptions, group, window, wsID, ref subUnitNumber, 
														ref allMulls, ref windowUnitList, ref currentGlassNumber,
														brandParadigmPlusVersionDatabaseInfo, wsDisplayName, wsBackendName, quoteStatus, hasNewUnitXML);
                                   
									break;
                                }
                            }
							
							// The window counter advances for every window, matched or not, so
							// window numbers stay the same whichever line items are processed.
							window++;
						}
					}
					#endregion

					#region Window Set Dimensions
					if (config.IncludeWindowSetDimensionsData)
					{
						//First find the corresponding line item id for this windowset by the windowset option ID
						foreach (WindowSetLineItem windowSetLI in windowSetLIs)
						{
							// A window set's dimensions are written only when a selected grouping
							// lists this set; the rows go to that grouping's line item with window
							// 0.
							if (windowSetLI.WindowSetID == lineItemId)
							{
								XmlNode dimensionsNode = xmlManager.SelectSingleNode("dimensions");
								if (dimensionsNode != null)
								{
									AddDimensions(dimensionsNode, "WindowSet Dimensions", group, 0, 0, windowSetLI.LineItemID, dtLIOptions, 
										wsID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, config, -1, true,
										brandParadigmPlusVersionDatabaseInfo,  quoteStatus, hasNewUnitXML);
								}
							}
						}
					}
					#endregion
					group++;
				}
			}
			
			//Add the mull information, this needs to be done after the mull positions are found in the window loop
			if (config.IncludeMullsData)
			{
				// Mull rows are written only here, because SetMullPositions fills in the side
				// numbers during the window pass.
				AddMullInfo(allMulls, mullLineItemList, ref dtLIOptions, quoteStatus, brandParadigmPlusVersionDatabaseInfo);
			}

			// Relationships are computed across the whole collected unit list, so they are added
			// after all window sets.
			if (config.IncludeUnitRelationshipsData)
			{
				//Update and add the unit relationship data
				AddUnitRelationships(windowUnitList, ref dtLIOptions, quoteStatus);
			}

			//Add the extra window information if configured
			if (config.IncludeOtherWindowData)
			{
				//Floating mulls are not possible so they are always added as subunit number 0
				AddOtherWindowData(windowUnitList, 0, ref dtLIOptions, quoteStatus);
			}

		}

		/// <summary>
		/// Wraps each ID with empty BOM XML so that the other overload fetches each line's XML from
		/// the database.
		/// </summary>
		public static void AddBomLineItemOptions(
			List<Guid> lineItemIDs, 
			LineItemOptionsDataAccess lineItemOptionsConnectionInfo, 
			LineItemOptionsConfig config, 
			int quoteStatus,
			ref bool deletedExistingLineItemOptions,
			ref DataTable lineItemOptionsSchema,
			ref SqlDataAdapter lineItemOptionsDataAdapter
			)
		{
			List<LineItemToExtract> newExtractList = new List<LineItemToExtract>();

			foreach (Guid lineItemId in lineItemIDs)
			{
				newExtractList.Add(new LineItemToExtract(lineItemId, string.Empty));
			}

			AddBomLineItemOptions(newExtractList, lineItemIDs, lineItemOptionsConnectionInfo, config, quoteStatus, ref deletedExistingLineItemOptions, ref lineItemOptionsSchema, ref lineItemOptionsDataAdapter);
		}


		/// <summary>
		/// When UseBOMSpecificTables is set, the work goes to the BOM tables and the method returns
		/// without touching line item options or the delete flag. Otherwise it deletes existing
		/// options once, then for each line loads its BOM XML, writes common and window BOM rows
		/// into a fresh clone of the schema, and saves that line's rows.
		/// </summary>
		public static void AddBomLineItemOptions(
			List<LineItemToExtract> extractList, 
			List<Guid> lineItemIDs, 
			LineItemOptionsDataAccess lineItemOptionsConnectionInfo, 
			LineItemOptionsConfig config, 
			int quoteStatus,
			ref bool deletedExistingLineItemOptions,
			ref DataTable lineItemOptionsSchema,
			ref SqlDataAdapter lineItemOptionsDataAdapter
			)
		{
			string xmlString;
			bool commonBOMProcessed = false;

			//Determine if this needs to go to the new root tables or is saving to the LI Options table
			if (config.UseBOMSpecificTables)
			{
				Dictionary<Guid, BomExtract> dBomExtracts;
				AddBomLineItemOptionsToAdditionalTables(extractList, lineItemOptionsConnectionInfo, config, out dBomExtracts);
				// The extract dictionary returned by the table path is not used here.
				return;
			}

			//Delete the existing options
			if (!deletedExistingLineItemOptions)
			{

				lineItemOptionsConnectionInfo.LineItemOptionsConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.DeleteLIOptions(conn, config.CommandTimeOut, lineItemIDs));

				deletedExistingLineItemOptions = true;
			}

			foreach (LineItemToExtract currentLineItem in extractList)
			{
				Guid gLineItemID = currentLineItem.LineItemID;

				if (string.IsNullOrEmpty(currentLineItem.BOMXML))
				{
					xmlString = lineItemOptionsConnectionInfo.CenterpointOrFENMEROConnection.ExecuteWithRetry(conn => RemoteDataAccessSQLStatic.GetBomXML(conn, config.CommandTimeOut, gLineItemID));
				}
				else
				{
					xmlString = currentLineItem.BOMXML;
				}

				if (xmlString.Length > 0)
				{
					XmlDocument xmlTB = new XmlDocument();

					xmlTB.LoadXml(xmlString);

					if (xmlTB.DocumentElement != null)
					{
						//Get the line item options table if needed
						if (lineItemOptionsSchema == null)
						{
							// The schema and adapter are cached through the ref parameters, so
							// only the first line with XML queries them.
							DataTable schemaTemp = lineItemOptionsSchema;
							SqlDataAdapter dataAdapterTemp = lineItemOptionsDataAdapter;
							lineItemOptionsConnectionInfo.LineItemOptionsConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.GetLIOptionsSchemaInformation(conn, config.CommandTimeOut, ref schemaTemp, ref dataAdapterTemp));
							lineItemOptionsSchema = schemaTemp;
							lineItemOptionsDataAdapter = dataAdapterTemp;
						}

						// Each line gets its own table and its own save call. When a later line
						// fails, the rows of earlier lines have already been passed to
						// UpdateLineItemOptions.
						DataTable dtLIOptions = lineItemOptionsSchema.Clone();

						//Process common boms
						if (config.AllowMultipleCommonBOMForLineItems || commonBOMProcessed == false)
						{
							// When multiple common BOMs are not allowed, only the first line in
							// the batch that has a CommonBOMS node gets common BOM rows.
							XmlNode commonBomNode = xmlTB.DocumentElement.SelectSingleNode("CommonBOMS");

							if (commonBomNode != null)
							{
								ProcessCommonBOM(commonBomNode, gLineItemID, ref dtLIOptions, config, quoteStatus);

								commonBOMProcessed = true;
							}
						}

						//Process BOMs for each differnt type of manager
						XmlNode xmlMgr = xmlTB.DocumentElement.SelectSingleNode("Windows");

						if (xmlMgr != null)
						{
							ProcessWindowsBOM(xmlMgr, gLineItemID, ref dtLIOptions, config, quoteStatus);
						}

						//Save the information
						if (dtLIOptions.Rows.Count > 0)
						{
							lineItemOptionsConnectionInfo.LineItemOptionsConnection.ExecuteWithRetry(conn => LineItemOptionsDataAccess.UpdateLineItemOptions(conn, config.CommandTimeOut, dtLIOptions));
						}
					}
				}
			}
		}

		// Loads the unit drawing image data for the given hash code and check digit.
		public static byte[] LoadUnitDrawingHash(string hashCode, int checkDigit, SqlConnection connectionObject, int commandTimeOut)
		{
			return LineItemOptionsDataAccess.LoadHashData("LoadUnitDrawingHash", hashCode, checkDigit, connectionObject, commandTimeOut);
		}

        /// <summary>
        /// For each side, writes the Value attribute of the first matching element as a Mulls row.
        /// The element's name, which is the side name without its final s, becomes the question:
        /// rightmulls/rightmull gives the question "rightmull". Rows carry glass number 0, sub unit
        /// number 0 and the current window counter.
        /// </summary>
        private static void AddMullIDsByLocation(XmlNode sourceXml, int windowSet, int window,
                                                    WindowSetLineItemList windowSetLIs,
                                                    DataTable dtLIOptions, int windowSetId, int quoteStatus)
        {
            List<string> mInfo = new List<string>(new string[] { "rightmulls", "leftmulls", "topmulls", "bottommulls" });
            foreach (string mullId in mInfo)
            {
                XmlNode node = sourceXml.SelectSingleNode(mullId);
                if(node != null)
                {
                    string sAnswerName = mullId.Substring(0, mullId.Length - 1);
                    XmlNode mullIdNode = node.SelectSingleNode(sAnswerName);
                    // The count check keeps index windowSet - 1 inside the list. With two grouping
                    // entries, for example, window set 3 writes nothing.
                    if (mullIdNode != null
                        && windowSetLIs.Count >= windowSet)
                    {
                        AddLineItemOption(windowSet, window, 0, 
                            MULLS, sAnswerName, 
                            mullIdNode.Attributes["Value"].Value, 
                            windowSetLIs[windowSet - 1].LineItemID, 
                            dtLIOptions, Guid.Empty, Guid.Empty, windowSetId, 
                            (int)LOConstSQLXmlTypes.agcXmlElem, 
                            default(Int32), default(Int32), default(Int32), 
                            string.Empty, string.Empty, string.Empty, 
                            quoteStatus);
                    }
                }

            }
        }

		/// <summary>
		/// Writes one window or sub unit and recurses through its sub units. A top-level call,
		/// marked by subUnitNumber -1, handles its sub units before its own data so it knows
		/// whether they numbered any glasses; if they did, its own glass details are skipped. A sub
		/// unit writes its own data first and then its children. The shared counter runs depth
		/// first: sub units A, A's child A1, then B get 1, 2 and 3. The method returns whether
		/// glasses were added.
		/// </summary>
		private static bool AddWindowNodeData(XmlNode windowNode, LineItemOptionsConfig optionsConfig, WindowLineItem windowLI, DataTable lineItemOptions, 
										int windowSetNumber, int windowNumber, int windowSetID, ref int subUnitNumber, ref MullDataList mullsList, 
										ref WindowUnitList windowUnits, ref int glassNumber, 
										BrandParadigmPlusVersionDatabaseInfo brandParadigmPlusVersionDatabaseInfo, string windowsetDisplayName, string windowsetBackendName, int quoteStatus, bool hasNewUnitXML)
        {
			XmlNode questionGroup;
			int glassNum = 0;
			// A copy is passed to AddSubUnitInfo so the top-level window's own rows keep -1 while
			// its sub units are numbered. The final count is written back at the end.
			int sUnitNumber = subUnitNumber;
			bool glassesAdded = false;
			bool isTopLevel = subUnitNumber == -1;
			
			//A top level window processes its sub units first so it is known whether the sub units added glasses
			if (isTopLevel)
			{
				glassesAdded = AddSubUnitInfo(windowNode, optionsConfig, windowLI, lineItemOptions,
											windowSetNumber, windowNumber, windowSetID, ref sUnitNumber, ref mullsList,
											ref windowUnits, ref glassNumber, brandParadigmPlusVersionDatabaseInfo, 
											windowsetDisplayName, windowsetBackendName, quoteStatus, hasNewUnitXML);
			}
			

			bool skipGlassDetails = glassesAdded;
			
			//If it is also setup to treat sub unit types as glass numbers then a sub unit of such a type
			//is handled like a top level glass with its own glass number
			if (optionsConfig.SubUnitTypesTreatedAsGlassNumbers != null 
				&& optionsConfig.SubUnitTypesTreatedAsGlassNumbers.Count > 0
				&& !isTopLevel)
			{
				// When the list is configured, sub units skip glass details by default. Only a
				// listed sub unit type turns them back on.
				skipGlassDetails = true;
				XmlNode subU = windowNode.SelectSingleNode("subunittype");

				if (subU != null)
				{
					int subUType;
					int.TryParse(subU.Attributes[0].Value, out subUType);
					
					// Two sub units of a listed type in one window take 1 and 2 from the shared
					// counter, which starts at 0 for each top-level window. Every row each of them
					// writes carries its number.
					if (optionsConfig.SubUnitTypesTreatedAsGlassNumbers.Contains(subUType))
					{
						//Increment the glass number
						glassNumber = glassNumber + 1;

						//This node is being treated like a top level glass
						skipGlassDetails = false;

						//Use the shared glass number for the data of this sub unit
						glassNum = glassNumber;
						
						//Mark this unit as having glasses
						glassesAdded = true;
					}
					
				}
			}

			//Get the questions
			if (optionsConfig.IncludeQuestionsData)
			{
				questionGroup = windowNode.SelectSingleNode("questiongroups");

				if (questionGroup != null)
				{
					// Each question group's rows use glassNum, which is 0 for top-level windows
					// and for sub units not treated as glass.
					foreach (XmlNode question in questionGroup.ChildNodes)
					{
						string questionGroupDisplayName = question.SelectSingleNode("name").Attributes[0].Value;
						string questionGroupBackendName = string.Empty;
						
						if (hasNewUnitXML && question.SelectSingleNode("backendname") != null)
						{
							questionGroupBackendName = question.SelectSingleNode("backendname").Attributes[0].Value;
						}

						AddQuestions(question, questionGroupDisplayName, windowSetNumber, windowNumber, glassNum, windowLI.LineItemID, lineItemOptions, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, optionsConfig, subUnitNumber, LineItemOptions.BackendQuestionType.Window, brandParadigmPlusVersionDatabaseInfo, quoteStatus, questionGroupBackendName, hasNewUnitXML);
					}
				}
			}

			//Get the window dimensions
			if (optionsConfig.IncludeWindowDimensionsData)
			{
				XmlNode dimensionsNode = windowNode.SelectSingleNode("dimensions");

				if (dimensionsNode != null)
				{
					AddDimensions(dimensionsNode, "Window Dimensions", windowSetNumber, windowNumber, glassNum, windowLI.LineItemID, lineItemOptions, 
						windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, optionsConfig, subUnitNumber, false,
						brandParadigmPlusVersionDatabaseInfo, quoteStatus, hasNewUnitXML);
				}
			}

			//Process the glass selections
			if (optionsConfig.IncludeGlassData || optionsConfig.IncludeGlassGrilleData || optionsConfig.IncludeGlassQuestionsData ||
				optionsConfig.IncludeGrilleApplicationData || optionsConfig.IncludeGrillePatternData)
			{
				// The glass list belongs to this node only, so grille bars match only the glasses
				// of the same window or sub unit.
				GlassDataList glasses = new GlassDataList();

				XmlNode glassNode = windowNode.SelectSingleNode("glasses");

				if (glassNode != null)
				{
					// Top-level glasses are numbered 1, 2, 3 in XML order. Sub unit glasses keep
					// glassNum, which is 0 or the sub unit's own glass number, so all glasses of
					// one sub unit share one number.
					foreach (XmlNode glass in glassNode.ChildNodes)
					{
						//Top level windows number their glasses in order
						if (isTopLevel) { glassNum = glassNum + 1; }

						#region Glass Position Data
						//Get glass data which has the location information and glass number saved off
						GlassData glassData = GetGlassData(glass, glassNum);

						//Save glass data off
						glasses.Add(glassData);
						#endregion

						if (optionsConfig.IncludeGlassQuestionsData && !skipGlassDetails)
						{
							AddQuestions(glass, "Glass", windowSetNumber, windowNumber, glassNum, windowLI.LineItemID, lineItemOptions, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem,
								0, optionsConfig, subUnitNumber, LineItemOptions.BackendQuestionType.Window, brandParadigmPlusVersionDatabaseInfo, quoteStatus, string.Empty, hasNewUnitXML);
						}

						// Each AddData call uses the element name (glassnumber, height, width,
						// shape, facing) as the question, under group Glass.
						if (optionsConfig.IncludeGlassData && !skipGlassDetails)
						{
							//Get the glass number, height, width, shape and facing
							AddData(glass, "glassnumber", windowSetNumber, windowNumber, glassNum, "Glass", windowLI.LineItemID, ref lineItemOptions, Guid.Empty,  Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, subUnitNumber, quoteStatus);
							AddData(glass, "height", windowSetNumber, windowNumber, glassNum, "Glass", windowLI.LineItemID, ref lineItemOptions, Guid.Empty,  Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, subUnitNumber, quoteStatus);
							AddData(glass, "width", windowSetNumber, windowNumber, glassNum, "Glass", windowLI.LineItemID, ref lineItemOptions, Guid.Empty,  Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, subUnitNumber, quoteStatus);
							AddData(glass, "shape", windowSetNumber, windowNumber, glassNum, "Glass", windowLI.LineItemID, ref lineItemOptions, Guid.Empty,  Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, subUnitNumber, quoteStatus);
							AddData(glass, "facing", windowSetNumber, windowNumber, glassNum, "Glass", windowLI.LineItemID, ref lineItemOptions, Guid.Empty,  Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, subUnitNumber, quoteStatus);
						}

						//Get the glass grille data
						if (optionsConfig.IncludeGlassGrilleData && !skipGlassDetails)
						{
							AddGrilleData(glass, windowSetNumber, windowNumber, glassNum, windowLI.LineItemID, ref lineItemOptions, windowSetID, subUnitNumber, quoteStatus);
						}
					}
				}

				//Get the grille application data
				if (optionsConfig.IncludeGrilleApplicationData)
				{
					XmlNode grilleAppNode = windowNode.SelectSingleNode("grilleapp");

					if (grilleAppNode != null)
					{
						// Writes a Grille Type row holding the display name under group Grille
						// Application at glass 0. The grilleapp node's own questions follow, with
						// the GrilleApp lookup type.
						string dataValue = grilleAppNode.SelectSingleNode("displayname").Attributes[0].Value;
						string grilleAppInstruction = string.Empty;

						string questionGroupDisplayName = "Grille Application";
						string questionBackendName = string.Empty;
						string questionGroupBackendName = string.Empty;
						string questionInstruction = "Grille Type";
						string answerInstruction = string.Empty;

						//Note the default glass number to 0
						AddLineItemOption(windowSetNumber, windowNumber, 0, questionGroupDisplayName, questionInstruction, dataValue,
										  windowLI.LineItemID, lineItemOptions, Guid.Empty, Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, subUnitNumber,
										  questionBackendName, answerInstruction, grilleAppInstruction, quoteStatus);

						AddQuestions(grilleAppNode, questionGroupDisplayName, windowSetNumber, windowNumber, 0, windowLI.LineItemID, lineItemOptions, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem,
							0, optionsConfig, subUnitNumber, LineItemOptions.BackendQuestionType.GrilleApp, brandParadigmPlusVersionDatabaseInfo, quoteStatus, questionBackendName, hasNewUnitXML);

					}
				}

				//Get the grille pattern data
				if (optionsConfig.IncludeGrillePatternData)
				{
					XmlNode grillePatternNode = windowNode.SelectSingleNode("grillepattern");

					int grilleBarNum = 0;

					// The pattern's display name is written first under Grille Pattern, then five
					// rows for each bar. A grillepattern element must contain a grillebars
					// element.
					if (grillePatternNode != null)
					{
						string dataValue = grillePatternNode.SelectSingleNode("displayname").Attributes[0].Value;

						string groupName = "Grille Pattern";
						string grilleOption = string.Empty;
						string questionGroupDisplayName = "Grille Pattern";
						string previousQuestionGroupBackendName = string.Empty;
						string backendGrilleOption = string.Empty;

						//Note the default glass number to 0
						AddLineItemOption(windowSetNumber, windowNumber, 0, groupName, questionGroupDisplayName, dataValue,
										  windowLI.LineItemID, lineItemOptions, Guid.Empty, Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, subUnitNumber,
										  grilleOption, previousQuestionGroupBackendName, backendGrilleOption, quoteStatus);

						//Loop through the grille bars, while doing this we need to determine the glass number
						//base on some x width info attached to each bar
						XmlNode grilleBars = grillePatternNode.SelectSingleNode("grillebars");

						// Bars are numbered from 1 within each window. Each bar's glass number
						// comes from GetGlassNumber, and is 0 when no glass contains the bar's
						// point.
						foreach (XmlNode grillebar in grilleBars.ChildNodes)
						{
							grilleBarNum = grilleBarNum + 1;

							int currentGlassNumber = GetGlassNumber(grillebar, glasses);
							string grilleBarInstruction = "Grille Bar";

							AddData(grillebar, "grillebartype", windowSetNumber, windowNumber, currentGlassNumber, grilleBarInstruction, windowLI.LineItemID, ref lineItemOptions, Guid.Empty, Guid.Empty,
										windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, grilleBarNum, subUnitNumber, quoteStatus);

							AddData(grillebar, "drawstartx", windowSetNumber, windowNumber, currentGlassNumber, grilleBarInstruction, windowLI.LineItemID, ref lineItemOptions,  Guid.Empty,  Guid.Empty,
										windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, grilleBarNum, subUnitNumber, quoteStatus);

							AddData(grillebar, "drawstarty", windowSetNumber, windowNumber, currentGlassNumber, grilleBarInstruction, windowLI.LineItemID, ref lineItemOptions,  Guid.Empty,  Guid.Empty,
										windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, grilleBarNum, subUnitNumber, quoteStatus);

							AddData(grillebar, "drawendy", windowSetNumber, windowNumber, currentGlassNumber, grilleBarInstruction, windowLI.LineItemID, ref lineItemOptions,  Guid.Empty,  Guid.Empty,
										windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, grilleBarNum, subUnitNumber, quoteStatus);

							AddData(grillebar, "drawendx", windowSetNumber, windowNumber, currentGlassNumber, grilleBarInstruction, windowLI.LineItemID, ref lineItemOptions,  Guid.Empty,  Guid.Empty,
										windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, grilleBarNum, subUnitNumber, quoteStatus);
						}
					}
				}
			}

			//Gather the mull position data. Needs to be done after mull information is loaded
			if (optionsConfig.IncludeMullsData & isTopLevel)
			{
				//Iterate through the mulls in the window and determine positions 
				SetMullPositions(windowNode, windowNumber, ref mullsList);
			}

			//If told to include the unit and subunit sequence ID, test boolean against if it should be ignored if the item is a subunit. Default is to include.
			if (optionsConfig.IncludeWindowSequenceIDData && (!optionsConfig.SkipSeqIDsOnSubUnits | isTopLevel))
			{
				// seqid rows use glassNum and the current sub unit number. With
				// SkipSeqIDsOnSubUnits set, only top-level windows write one.
				XmlNode seqID = windowNode.SelectSingleNode("seqid");
				if (seqID != null)
				{
					AddLineItemOption(windowSetNumber, windowNumber, glassNum,
										"seqid", "seqid", seqID.InnerText,
										windowLI.LineItemID, lineItemOptions, Guid.Empty,  Guid.Empty, windowSetID,
										(int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, subUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
				}
			}

			//Data for unit relationships and unit other data
			if (optionsConfig.IncludeUnitRelationshipsData || optionsConfig.IncludeOtherWindowData)
			{
				// Units are added in processing order, so a top-level window's sub units are added
				// before the window itself. UpdateUnitRelationships pairs neighbours in that
				// order.
				AddWindowData(windowNode, windowSetNumber, windowNumber, windowSetID, windowLI.LineItemID, ref windowUnits, subUnitNumber, 
								windowsetDisplayName, windowsetBackendName);
			}

			if (!isTopLevel)
			{
				// A sub unit recurses into its own sub units here, after its own rows, and passes
				// the shared counter by ref.
				AddSubUnitInfo(windowNode, optionsConfig, windowLI, lineItemOptions, windowSetNumber, windowNumber,
								windowSetID, ref subUnitNumber, ref mullsList, ref windowUnits, ref glassNumber, 
								brandParadigmPlusVersionDatabaseInfo, windowsetDisplayName, windowsetBackendName, quoteStatus, hasNewUnitXML);
			}
			else
			{
				// The top-level call returns the count reached by its sub units through its ref
				// parameter.
				subUnitNumber = sUnitNumber;
			}

            return glassesAdded;
        }
		
		/// <summary>
		/// When IncludeSubUnitData is set, writes this node's template attributes and then handles
		/// each child under subunits as a window through AddWindowNodeData. The first sub unit of a
		/// top-level window moves the counter from -1 to 1; every other sub unit adds 1. Returns
		/// the glasses flag of the last sub unit processed, or false when there are none or sub
		/// unit data is off.
		/// </summary>
		private static bool AddSubUnitInfo(XmlNode windowNode, LineItemOptionsConfig optionsConfig, WindowLineItem windowLI, DataTable lineItemOptions, 
									   int windowSetNumber, int windowNumber, int windowSetID,
										ref int subUnitNumber, ref MullDataList mullsList, 
										ref WindowUnitList windowUnits, ref int glassNumber, 
										BrandParadigmPlusVersionDatabaseInfo brandParadigmPlusVersionDatabaseInfo, string windowsetDisplayName, string windowsetBackendName, int quoteStatus, bool hasNewUnitXML)
		{
			bool glassesAdded = false;

			if (optionsConfig.IncludeSubUnitData)
			{
				#region Get template from this SUB UNIT
				if (optionsConfig.IncludeTemplatesData == true)
				{
					XmlNode templateNode = windowNode.SelectSingleNode("templates");

					if (templateNode != null)
					{
						//Add attributes and translate their values to displayed names, if applicable
						bool addAttributesDirectly = true;

						if (optionsConfig.TranslatePKAttributeIDsToNames)
						{
							if (hasNewUnitXML)
							{
								//Get the display names from the XML
								addAttributesDirectly = false;
								// The newer XML carries display names on the window node's own
								// elements. The elements seriesid and windowtype are stored under
								// the questions series and shape. A missing productconfiguration
								// element is written as Standard; any other missing element is
								// written with an empty answer.
								List<String> attributeTranslated = new List<string>(new string[] { "seriesid", "producttype", "windowtype", "productconfiguration", "baseproducttype" });
								foreach (string attriName in attributeTranslated)
								{
									string productAttribute;
									if (attriName == "seriesid")
									{
										productAttribute = "series";
									}
									else if (attriName == "windowtype")
									{
										productAttribute = "shape";
									}
									else
									{
										productAttribute = attriName;
									}


									var sourceNode = windowNode.SelectSingleNode(attriName);

									string templateValNameUntranslated = string.Empty;

									if (sourceNode == null)
									{
										if (attriName == "productconfiguration")
										{
											templateValNameUntranslated = "Standard";
										}
									}
									else
									{
										templateValNameUntranslated = ((XmlElement)sourceNode).GetAttribute("displayname");
									}

									AddLineItemOption(windowSetNumber, windowNumber, glassNumber, TEMPLATES, productAttribute, templateValNameUntranslated, windowLI.LineItemID, lineItemOptions, Guid.Empty, Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, subUnitNumber, null, null, string.Empty, string.Empty, string.Empty, quoteStatus, brandParadigmPlusVersionDatabaseInfo, null);
								}
							}
							else if (brandParadigmPlusVersionDatabaseInfo.IsValid())
							{
								//Get the display names from the brand database
								addAttributesDirectly = false;
								// i is the lookup index passed to LoadTemplateDisplayName. It is
								// reset after productconfiguration, so the order series,
								// producttype, shape, productconfiguration, baseproducttype uses
								// 1, 2, 3, 4, 2, and baseproducttype shares producttype's index.
								int i = 1;
								foreach (string attriName in new List<String>(new string[] { "series", "producttype", "shape", "productconfiguration", "baseproducttype" }))
								{
									if (i == 5) { i = 2; }

									string templateValNameUntranslated = string.Empty;

									BrandedParadigmPlusDatabaseInfo ppWebDBInfo = null;
									// A productconfiguration of 0 is written as Standard without a
									// lookup.
									if ((i == 4) && (templateNode.Attributes[attriName].Value == "0"))
									{
										templateValNameUntranslated = "Standard";
									}
									else
									{
										bool worked;
										int oldAttriID;
										worked = int.TryParse(templateNode.Attributes[attriName].Value, out oldAttriID);

										// In the disconnected context, the name is loaded now, or
										// left empty when the attribute is not an integer.
										// Otherwise the row gets an empty answer and the lookup
										// object is attached to it for later resolution.
										if (brandParadigmPlusVersionDatabaseInfo.Context == BrandParadigmPlusVersionDatabaseInfoContext.Disconnected)
										{
											templateValNameUntranslated = worked ? brandParadigmPlusVersionDatabaseInfo.LoadTemplateDisplayName(i, oldAttriID) : string.Empty;
										}
										else
										{
											templateValNameUntranslated = string.Empty;
											if (worked)
											{
												ppWebDBInfo = new BrandedParadigmPlusDatabaseInfo(BrandedParadigmPlusDatabaseInfoType.Template, i, oldAttriID);
											}
										}
									}
									AddLineItemOption(windowSetNumber, windowNumber, glassNumber, TEMPLATES, attriName, templateValNameUntranslated, windowLI.LineItemID, lineItemOptions, Guid.Empty, Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, subUnitNumber, null, null, string.Empty, string.Empty, string.Empty, quoteStatus, brandParadigmPlusVersionDatabaseInfo, ppWebDBInfo);
									i = i + 1;
								}
							}
						}

						//Add attributes directly without translating if translation is not attempted
						if (addAttributesDirectly == true)
						{
							// Untranslated attributes are written in the order series,
							// producttype, baseproducttype, productconfiguration, shape.
							// AddAttributeToLIO skips empty ones.
							AddAttributeToLIO(templateNode, "series", TEMPLATES, windowSetNumber, windowNumber, glassNumber, windowLI.LineItemID, lineItemOptions, Guid.Empty, Guid.Empty,
															windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, subUnitNumber, quoteStatus);
							AddAttributeToLIO(templateNode, "producttype", TEMPLATES, windowSetNumber, windowNumber, glassNumber, windowLI.LineItemID, lineItemOptions, Guid.Empty, Guid.Empty,
															windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, subUnitNumber, quoteStatus);
							AddAttributeToLIO(templateNode, "baseproducttype", TEMPLATES, windowSetNumber, windowNumber, glassNumber, windowLI.LineItemID, lineItemOptions, Guid.Empty, Guid.Empty,
															windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, subUnitNumber, quoteStatus);
							AddAttributeToLIO(templateNode, "productconfiguration", TEMPLATES, windowSetNumber, windowNumber, glassNumber, windowLI.LineItemID, lineItemOptions, Guid.Empty, Guid.Empty,
															windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, subUnitNumber, quoteStatus);
							AddAttributeToLIO(templateNode, "shape", TEMPLATES, windowSetNumber, windowNumber, glassNumber, windowLI.LineItemID, lineItemOptions, Guid.Empty, Guid.Empty,
															windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, subUnitNumber, quoteStatus);
						}
					}
				}
				#endregion

				XmlNode sunitNode = windowNode.SelectSingleNode("subunits");

				//Process the sub unit the same as a window
				if (sunitNode != null)
				{
					foreach (XmlNode subUnitNode in sunitNode.ChildNodes)
					{
						//Increment the subunit number
						if (subUnitNumber < 0) { subUnitNumber = 0; }
						// A negative counter is first raised to 0, so a top-level window's first
						// sub unit is 1. Nested calls continue from the parent's number.
						subUnitNumber = subUnitNumber + 1;

						//Determine if this sub unit will have glasses - if their display numbers will increment.  This is needed since we need
						//to know if subunits have them so when we are defaulting to the original glass numbers it is known which one to default to
						glassesAdded = AddWindowNodeData(subUnitNode, optionsConfig, windowLI, lineItemOptions, windowSetNumber, windowNumber, windowSetID, ref subUnitNumber, ref mullsList, 
							ref windowUnits, ref glassNumber, brandParadigmPlusVersionDatabaseInfo, windowsetDisplayName, windowsetBackendName, quoteStatus, hasNewUnitXML);
					}
				}
			}

			return glassesAdded;
		}

        /// <summary>
        /// Writes the named attribute of mainNode, with its own name as the question, and skips
        /// empty values. The attribute must exist, because its Value is read directly.
        /// </summary>
        private static void AddAttributeToLIO(XmlNode mainNode, string attributeName, string questionGroup, int windowSetNumber, int windowNumber, int glassNumber, Guid lineItemID, DataTable lineItemOptions,
															Guid questionID,  Guid answerID, int windowSetID, int xmlType, int grilleBarNumber, int mullNumber, int subUnitNumber, int quoteStatus)
        {
            string attributeValue = mainNode.Attributes[attributeName].Value;

            if (!string.IsNullOrEmpty(attributeValue))
            {

                //Note the default glass number to 0
                AddLineItemOption(windowSetNumber, windowNumber, glassNumber, questionGroup, attributeName, attributeValue,
                                  lineItemID, lineItemOptions, questionID,  answerID, windowSetID, xmlType, grilleBarNumber, mullNumber, subUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
            }
        }

		/// <summary>
		/// Writes one row for each question under the questions child whose answer resolves to
		/// non-empty text. An invisible question is kept only when IncludeAllInvisibleQuestions is
		/// set or InvisibleQuestions contains its upper-cased display name. Backend names come from
		/// the XML in the newer format. In the older format they come from the brand database,
		/// loaded now in the disconnected context or attached to the row as a pending lookup.
		/// </summary>
		private static void AddQuestions(XmlNode groupNode, string groupName, int windowSet, int window, int glassNumber, Guid lineItemID, DataTable dtLIOptions, int windowSetID, 
										int xmlType, int grilleBarNumber, LineItemOptionsConfig config, int subUnitNumber, LineItemOptions.BackendQuestionType questionType, BrandParadigmPlusVersionDatabaseInfo brandParadigmPlusVersionDatabaseInfo, int quoteStatus, string groupBackendName, bool hasNewUnitXML)
        {
			if (groupNode.SelectSingleNode("questions") != null)
			{
                foreach (XmlNode question in groupNode.SelectSingleNode("questions").ChildNodes)
				{
					string questionGroupBackendName = "";
					string questionBackendName = "";
					string answerBackendName = "";
					
					//Grab the first uid (the question uid) from the "id" node, since it also has a "currentanswerid" child node with its own uid element
                    Guid questionId = new Guid(question.SelectSingleNode("id").Attributes[0].Value);
					string questionName = question.SelectSingleNode("displayname").Attributes[0].Value;

					bool isInvisibleQuestionFlaggedForShowing = false;
					//Check to see whether we are getting "Invisible" questions in the properties. 
					//Those are Visible="False" tagged XML elements inside the <questions></questions> node
					bool doWeShowInvisibleButForcedToBeVisibleQuestions = Convert.ToBoolean(question.SelectSingleNode("visible").Attributes[0].Value);
					if (!doWeShowInvisibleButForcedToBeVisibleQuestions)
					{
						isInvisibleQuestionFlaggedForShowing = config.IncludeAllInvisibleQuestions || (config.InvisibleQuestions.Contains(questionName.ToUpper()));
					}

					//The question or not being visible is approved for full inclusion.
					if (doWeShowInvisibleButForcedToBeVisibleQuestions || isInvisibleQuestionFlaggedForShowing)
					{
						if (hasNewUnitXML)
						{
							//Support for Backend names in XML
							if (config.PopulateBackendName)
							{
								questionGroupBackendName = groupBackendName;

								if (question.SelectSingleNode("backendname") != null)
								{
									questionBackendName = question.SelectSingleNode("backendname").Attributes[0].Value;
								}
								if (question.SelectSingleNode("answerbackendname") != null)
								{
									answerBackendName = question.SelectSingleNode("answerbackendname").Attributes[0].Value;
								}
							}
						}

						string answerNameUntranslated = "";

						// A missing currentanswerid gives Guid.Empty, and AddLineItemOption then
						// leaves AnswerID unset.
						var currentAnswerID = GetNodeAttribute(question, "currentanswerid");
						Guid answerId = currentAnswerID.Length > 0 ? new Guid(currentAnswerID) : new Guid();
						
						// The answer text is resolved in this order: the trimmed answername,
						// unless UseStringValueAnswerName is set; then a non-blank
						// currentstringvalue; then currentfloatvalue unless it is -1; and, only
						// with UseStringValueAnswerName, answername last. For example, with the
						// flag off, no answername and a float of 36.5, the answer is "36.5". A
						// float of -1 with nothing else gives no row.
						if (config.UseStringValueAnswerName == false)
						{
							XmlNode answerNameNode = question.SelectSingleNode("answername");
							if (answerNameNode != null && answerNameNode.Attributes[0].Value != null)
								answerNameUntranslated = answerNameNode.Attributes[0].Value.Trim();
						}

						if (answerNameUntranslated.Length == 0)
						{
							XmlNode stringValueNode = question.SelectSingleNode("currentstringvalue");

							if (stringValueNode != null && stringValueNode.Attributes[0].Value.Trim().Length > 0)
							{
								answerNameUntranslated = stringValueNode.Attributes[0].Value;
							}
							else
							{
								XmlNode floatValueNode = question.SelectSingleNode("currentfloatvalue");

								if (floatValueNode != null && floatValueNode.Attributes[0].Value.Trim() != "-1")
								{
									answerNameUntranslated = floatValueNode.Attributes[0].Value;
								}
								else if (config.UseStringValueAnswerName)
								{
									XmlNode answerStringValueNode = question.SelectSingleNode("answername");

									if (answerStringValueNode != null && answerStringValueNode.Attributes[0].Value.Trim().Length > 0)
									{
										answerNameUntranslated = answerStringValueNode.Attributes[0].Value;
									}
								}
							}
						}

						BrandedParadigmPlusDatabaseInfo ppWebDBInfo = null;
						//Create the ppwebdatabasinfo object if we don't already have the data needed to populate the backend names AND if the type of question requires a database hit
						BrandedParadigmPlusDatabaseInfoType dbInfoType = BrandedParadigmPlusDatabaseInfoType.None;
						// Database lookups run only for the older XML and only with a valid brand
						// database. WindowsetLayout maps to no type and gets no lookup.
						if (config.PopulateBackendName
							&& brandParadigmPlusVersionDatabaseInfo.IsValid() && !hasNewUnitXML)
						{
							switch (questionType)
							{
								case BackendQuestionType.GrilleApp:
									dbInfoType = BrandedParadigmPlusDatabaseInfoType.GrilleAppQnA;
									break;
								case BackendQuestionType.Window:
									dbInfoType = BrandedParadigmPlusDatabaseInfoType.WindowQnA;
									break;
								case BackendQuestionType.Wrapping:
									dbInfoType = BrandedParadigmPlusDatabaseInfoType.WrappingQnA;
									break;
							}
							if (dbInfoType != (BrandedParadigmPlusDatabaseInfoType.None))
							{
								if (brandParadigmPlusVersionDatabaseInfo.Context == BrandParadigmPlusVersionDatabaseInfoContext.Disconnected)
								{
									brandParadigmPlusVersionDatabaseInfo.LoadQnA(dbInfoType, questionId, answerId, ref questionGroupBackendName, ref questionBackendName, ref answerBackendName);
								}
								else
								{
									ppWebDBInfo = new BrandedParadigmPlusDatabaseInfo(dbInfoType, questionId, answerId);
								}
							}
						}

                        // A row is written only when some answer text was found. Visibility is
                        // stored only if configured, and the common logic value needs an attribute
                        // that parses as an integer.
                        if (answerNameUntranslated.Length > 0)
                        {
                            bool? visible = null;
                            int? commonLogicValue = null;
                            if (config.IncludeQuestionVisibility)
                            {
                                visible = doWeShowInvisibleButForcedToBeVisibleQuestions;
                            }

                            if (config.IncludeQuestionCommonLogicValue)
                            {
                                XmlNode clvNode = question.SelectSingleNode("commonlogicvalue");

                                if (clvNode != null && clvNode.Attributes != null && clvNode.Attributes.Count > 0)
                                {
                                    commonLogicValue = Convert.ToInt32(clvNode.Attributes[0].Value);
                                }
                            }

                            AddLineItemOption(windowSet, window, glassNumber, groupName, questionName, answerNameUntranslated, lineItemID, dtLIOptions,
                                            questionId, answerId, windowSetID, xmlType, grilleBarNumber, 0, subUnitNumber, visible, commonLogicValue, questionGroupBackendName,
                                            questionBackendName, answerBackendName, quoteStatus, brandParadigmPlusVersionDatabaseInfo, ppWebDBInfo);
                        }
                    }
                }
            }
		}

		/// <summary>
		/// Writes one row for each dimension child that has a display name and a value, using the
		/// same visibility rule as AddQuestions. Rows carry no question or answer IDs. When
		/// LookupDimensionDisplayNameInDB is set and a current answer exists, a second row named
		/// after the question plus " - Display Name" holds the answer's display name.
		/// </summary>
		private static void AddDimensions(XmlNode dimensionsNode, string groupName, int windowSet, int window, int glassNumber, 
												Guid lineItemID, DataTable dtLIOptions, 
												int windowSetID, int xmlType, int grilleBarNumber, LineItemOptionsConfig config, 
												int subUnitNumber, bool windowSetDimensions,
												BrandParadigmPlusVersionDatabaseInfo brandParadigmPlusVersionDatabaseInfo, int quoteStatus, bool hasNewUnitXML)
		{	
			string questionGroupBackendName = null;

			if (dimensionsNode != null)
			{
				foreach (XmlNode dimension in dimensionsNode.ChildNodes)
				{
					#region Question display name should not be null and should be visible or the include all invisible questions flag should be set and the question matches one of the included invisible questions
					bool? visible = null;
					int? commonLogicValue = null;
					string questionDisplayName = string.Empty, answerName= string.Empty;

                    if (dimension.SelectSingleNode("displayname") != null)
					{
						questionDisplayName = dimension.SelectSingleNode("displayname").Attributes[0].Value;
                    }

					bool isInvisibleQuestionFlaggedForShowing = false;
					// Every dimension must have a visible element. The invisible-question check
					// applies only when there is a display name.
					bool doWeShowInvisibleButForcedToBeVisibleQuestions = Convert.ToBoolean(dimension.SelectSingleNode("visible").Attributes[0].Value);
					if (!doWeShowInvisibleButForcedToBeVisibleQuestions && questionDisplayName.Length > 0)
					{
						isInvisibleQuestionFlaggedForShowing = config.IncludeAllInvisibleQuestions || (config.InvisibleQuestions.Contains(questionDisplayName.ToUpper()));
					}
					#endregion


					#region the question/answer pair is approved for full inclusion
					if (doWeShowInvisibleButForcedToBeVisibleQuestions || isInvisibleQuestionFlaggedForShowing)
					{
						if (dimension.SelectSingleNode("value") != null)
                        {
							answerName = dimension.SelectSingleNode("value").Attributes[0].Value;
						}

						// Both the display name and the value must be non-empty for anything to be
						// written.
						if (questionDisplayName.Length > 0 & answerName.Length > 0)
						{
							if (config.IncludeQuestionVisibility)
							{
								visible = doWeShowInvisibleButForcedToBeVisibleQuestions;
							}

							if (config.IncludeQuestionCommonLogicValue)
							{
								XmlNode clvNode = dimension.SelectSingleNode("commonlogicvalue");

								if (clvNode != null && clvNode.Attributes != null && clvNode.Attributes.Count > 0)
								{
									commonLogicValue = Convert.ToInt32(clvNode.Attributes[0].Value);
								}
							}

							#region Get database info for backendname lookup and the current answer name node

							BrandedParadigmPlusDatabaseInfo ppWebDBInfo = null;
							string backendName = string.Empty, answerBackendName = string.Empty;
							
							XmlNode currentAnswerIdNode = dimension.SelectSingleNode("currentanswerid");
							if (config.PopulateBackendName)
							{
								if (hasNewUnitXML)
								{
									if (dimension.SelectSingleNode("backendname") != null)
									{
										backendName = dimension.SelectSingleNode("backendname").Attributes[0].Value;
									}

									if (dimension.SelectSingleNode("CurrentAnswerBackendName") != null)
									{
										answerBackendName = dimension.SelectSingleNode("CurrentAnswerBackendName").Attributes[0].Value;
									}
								}
								else if (brandParadigmPlusVersionDatabaseInfo.IsValid())
								{
									Guid brandPPWebDimensionQuestionGuid = new Guid(dimension.SelectSingleNode("id").Attributes[0].Value);
									Guid currentAnswerGuid = Guid.Empty;
									if (currentAnswerIdNode != null)
									{
										currentAnswerGuid = new Guid(currentAnswerIdNode.Attributes[0].Value);
									}

									// The lookup type depends on whether these are window set
									// dimensions or window dimensions.
									BrandedParadigmPlusDatabaseInfoType dbInfoType = windowSetDimensions ? BrandedParadigmPlusDatabaseInfoType.WindowSetDimensionBackendNames : BrandedParadigmPlusDatabaseInfoType.WindowDimensionBackendNames;
									if (brandParadigmPlusVersionDatabaseInfo.Context == BrandParadigmPlusVersionDatabaseInfoContext.Disconnected)
									{
										brandParadigmPlusVersionDatabaseInfo.LoadQnA(dbInfoType, brandPPWebDimensionQuestionGuid, currentAnswerGuid, ref questionGroupBackendName, ref backendName, ref answerBackendName);
									}
									else
									{
										ppWebDBInfo = new BrandedParadigmPlusDatabaseInfo(dbInfoType, brandPPWebDimensionQuestionGuid, currentAnswerGuid);
									}
								}
							}
							#endregion

							AddLineItemOption(windowSet, window, glassNumber, groupName, questionDisplayName, answerName, lineItemID, 
												dtLIOptions, Guid.Empty,  Guid.Empty, windowSetID, xmlType, grilleBarNumber, 0, subUnitNumber,
                                                 visible, commonLogicValue, string.Empty, backendName, answerBackendName, quoteStatus, 
                                                 brandParadigmPlusVersionDatabaseInfo, ppWebDBInfo);

							//Dimension Answer Display Names
							if (config.LookupDimensionDisplayNameInDB == true && currentAnswerIdNode != null)
							{
								ppWebDBInfo = null;
								string answerDesc = string.Empty;

								// The XML's CurrentAnswerDisplayName is used first; the database
								// is tried only for the older format. The row is written when text
								// was found or a deferred lookup is pending.
								if (dimension.SelectSingleNode("CurrentAnswerDisplayName") != null)
								{
									answerDesc = dimension.SelectSingleNode("CurrentAnswerDisplayName").Attributes[0].Value;
								}
								else if (hasNewUnitXML == false)
								{
									BrandedParadigmPlusDatabaseInfoType brandPpOptionType = windowSetDimensions ? BrandedParadigmPlusDatabaseInfoType.WindowSetDimensionDisplayName : BrandedParadigmPlusDatabaseInfoType.WindowDimensionDisplayName;
									Guid optionId = new Guid(currentAnswerIdNode.Attributes[0].Value);

									if (brandParadigmPlusVersionDatabaseInfo.Context == BrandParadigmPlusVersionDatabaseInfoContext.Disconnected)
									{
										answerDesc = brandParadigmPlusVersionDatabaseInfo.LoadDimensionAnswerDisplayName(brandPpOptionType, optionId);
									}
									else
									{
										answerDesc = string.Empty;
										ppWebDBInfo = new BrandedParadigmPlusDatabaseInfo(brandPpOptionType, optionId);
									}
								}

								if ((!string.IsNullOrEmpty(answerDesc)) || ppWebDBInfo != null)
								{
									AddLineItemOption(windowSet, window, glassNumber, groupName, questionDisplayName + " - Display Name", answerDesc, lineItemID,
													  dtLIOptions, Guid.Empty,  Guid.Empty, windowSetID, xmlType, grilleBarNumber, 0, subUnitNumber,
													  visible, commonLogicValue, string.Empty, backendName, answerBackendName, quoteStatus, brandParadigmPlusVersionDatabaseInfo, ppWebDBInfo);
								}
							}
						}
					}
					#endregion
				}
			}
		}

		/// <summary>
		/// Records which window lies on each side of a mull. A mull listed in this window's
		/// rightmulls has the window on its left, so LeftWindowNumber gets this window's number.
		/// leftmulls, topmulls and bottommulls fill the right, bottom and top numbers in the same
		/// way. The first window to claim a side keeps it, and each mull ID is read from the first
		/// attribute of its element.
		/// </summary>
		private static void SetMullPositions(XmlNode windowNode, int windowNumber, ref MullDataList mullsList)
		{
			XmlNode mulls = windowNode.SelectSingleNode("rightmulls");
			Guid mullId;
			
			if (mulls != null)
			{
				foreach (XmlNode mull in mulls.ChildNodes)
				{
					mullId = new Guid(mull.Attributes[0].Value);

					//Iterate through the mulls looking for the one with the matching ID
					foreach (MullData mullData in mullsList)
					{
						if (mullData.ID == mullId && mullData.LeftWindowNumber == 0)
						{
							mullData.LeftWindowNumber = windowNumber;
							break;
						}
					}
				}
			}

			mulls = windowNode.SelectSingleNode("leftmulls");
			
			if (mulls != null)
			{
				foreach (XmlNode mull in mulls.ChildNodes)
				{
					mullId = new Guid(mull.Attributes[0].Value);

					//Iterate through the mulls looking for the one with the matching ID
					foreach (MullData mullData in mullsList)
					{
						if (mullData.ID == mullId && mullData.RightWindowNumber == 0)
						{
							mullData.RightWindowNumber = windowNumber;
							break;
						}
					}
				}
			}

			mulls = windowNode.SelectSingleNode("topmulls");
			
			if (mulls != null)
			{
				foreach (XmlNode mull in mulls.ChildNodes)
				{
					mullId = new Guid(mull.Attributes[0].Value);

					//Iterate through the mulls looking for the one with the matching ID
					foreach (MullData mullData in mullsList)
					{
						if (mullData.ID == mullId && mullData.BottomWindowNumber == 0)
						{
							mullData.BottomWindowNumber = windowNumber;
							break;
						}
					}
				}
			}

			mulls = windowNode.SelectSingleNode("bottommulls");
			
			if (mulls != null)
			{
				foreach (XmlNode mull in mulls.ChildNodes)
				{
					mullId = new Guid(mull.Attributes[0].Value);

					//Iterate through the mulls looking for the one with the matching ID
					foreach (MullData mullData in mullsList)
					{
						if (mullData.ID == mullId && mullData.TopWindowNumber == 0)
						{
							mullData.TopWindowNumber = windowNumber;
							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Adds each mull that is not already in the list, numbering new mulls from the shared
		/// counter, so a mull met twice keeps the number, window set and data from its first
		/// occurrence. mullid, value and mulltype must be present, and value and mulltype numeric;
		/// wsid, orientation, height and width are optional. For the older XML with
		/// LookupMullNameInDB, a missing name is looked up in the brand database, now or deferred
		/// to AddMullInfo's row.
		/// </summary>
		private static void GetMullData(XmlNode mullsNode, ref int mullNumber, ref MullDataList mulls, int windowSetNumber, int windowSetID,
												LineItemOptionsConfig config, BrandParadigmPlusVersionDatabaseInfo brandParadigmPlusVersionDatabaseInfo,
												DataTable dtLIOptions, MullLineItemList mullLineItemList, int quoteStatus, bool hasNewUnitXML)
		{
			
			if (mullsNode != null)
			{
				foreach (XmlNode mull in mullsNode.ChildNodes)
				{
					Guid mullId = new Guid(mull.SelectSingleNode("mullid").Attributes[0].Value);

					//Make sure it doesn't exist already
					if (!mulls.Exists(delegate(MullData mull2) { return mull2.ID == mullId; }))
					{
						mullNumber = mullNumber + 1;

						XmlNode xMulls;
						MullData mullData = new MullData();
						mullData.Number = mullNumber;
						mullData.ID = mullId;
						mullData.WindowSetNumber = windowSetNumber;
						mullData.Value = Convert.ToDouble(mull.SelectSingleNode("value").Attributes[0].Value);
						mullData.Type = Convert.ToInt32(mull.SelectSingleNode("mulltype").Attributes[0].Value);
						// A positive window set ID from the caller takes precedence. The root pass
						// passes 0, so those mulls use their own wsid element, or 0 when there is
						// none.
						if (windowSetID > 0)
						{
							mullData.WindowSetID = windowSetID;
						}
						else
						{
							xMulls = mull.SelectSingleNode("wsid");
							if (xMulls != null)
							{
								mullData.WindowSetID = Convert.ToInt32(xMulls.Attributes[0].Value);
							}
							else
							{
								mullData.WindowSetID = 0;
							}
						}
						xMulls = mull.SelectSingleNode("mullorientation");
						if (xMulls != null)
						{
							mullData.Orientation = Convert.ToInt32(xMulls.Attributes[0].Value);
						}
						else
						{
							mullData.Orientation = 0;
						}
						xMulls = mull.SelectSingleNode("height");
						//These might not exist - so just make sure it is there
						if (xMulls != null)
						{
							mullData.Height = Convert.ToDouble(xMulls.Attributes[0].Value);
						}

						xMulls = mull.SelectSingleNode("width");
						//These might not exist - so just make sure it is there
						if (xMulls != null)
						{
							mullData.Width = Convert.ToDouble(xMulls.Attributes[0].Value);
						}

						xMulls = mull.SelectSingleNode("answername");

						//Need to use the answer name instead of answer id since answer ids are 0 for the 
						//default
						if (xMulls != null)
						{
							mullData.Name = xMulls.Attributes[0].Value;
						}

						xMulls = mull.SelectSingleNode("currentanswerid");

						if (xMulls != null)
						{
							mullData.CurrentAnswerID = xMulls.Attributes[0].Value;

							// The name is looked up only when answername gave nothing; the
							// currentanswerid must then be a valid Guid.
							if (String.IsNullOrEmpty(mullData.Name) && config.LookupMullNameInDB && !hasNewUnitXML)
							{
								Guid mullValueID = new Guid(mullData.CurrentAnswerID);
								if (brandParadigmPlusVersionDatabaseInfo.Context == BrandParadigmPlusVersionDatabaseInfoContext.Disconnected)
								{																	
									mullData.Name = brandParadigmPlusVersionDatabaseInfo.LoadMullValueDisplayName(mullValueID);
								}
								else
								{
									mullData.Name = string.Empty;
									mullData.NeededBrandedPPDBInfo = new BrandedParadigmPlusDatabaseInfo(BrandedParadigmPlusDatabaseInfoType.MullValues, mullValueID);
								}
							}
						}

						//Mull catalog information
						xMulls = mull.SelectSingleNode("selectedmulloption");
						if (xMulls != null && xMulls.Attributes["Name"] != null)
						{
							mullData.SelectedMullOption = xMulls.Attributes["Name"].Value;
						}

						xMulls = mull.SelectSingleNode("visualindicator");
						if (xMulls != null)
						{
							mullData.VisualIndicator = xMulls.Attributes[0].Value;
						}

						// Mull question rows are written as the mulls are read, against the line
						// item that mullLineItemList maps this mull to, with window 0, glass 0 and
						// no sub unit number.
						if (config.IncludeMullQA)
						{
							//Get the line item output ID for the mull and then record the mull qa line items
							Guid gLineItem = mullLineItemList.GetLineItemID(mullData.ID);

							xMulls = mull.SelectSingleNode("xmullquestions");
							if (xMulls != null)
							{
								xMulls = xMulls.SelectSingleNode("questions");
							}

							if (xMulls != null)
							{
								//Process the mullqa
								foreach (XmlNode question in xMulls.ChildNodes)
								{
									string answerBackendName = "";
									string sAnswerName = "";
									string questionBackendName = "";
									string displayName = "";
									
									displayName = question.SelectSingleNode("displayname").Attributes[0].Value;
									Guid questionID = new Guid(question.SelectSingleNode("questionid").Attributes[0].Value);
									if (config.PopulateBackendName)
									{
										questionBackendName = question.SelectSingleNode("backendname").Attributes[0].Value;
									}

									XmlNode currentAnswerNode = question.SelectSingleNode("currentanswer");

									// A currentanswer element means a coded answer: its name is in
									// currentanswername and its integer drives the backend name
									// lookup. Otherwise the row uses currentstringvalue, or an
									// empty answer when that is missing too.
									if (currentAnswerNode != null)
									{
										int mullValue = Int32.Parse(currentAnswerNode.Attributes[0].Value);
										sAnswerName = question.SelectSingleNode("currentanswername").Attributes[0].Value;

										BrandedParadigmPlusDatabaseInfo ppWebDBInfo = null;
										if (config.PopulateBackendName)
										{
											if (hasNewUnitXML)
											{
												//Support for Backend names in XML
												if (question.SelectSingleNode("currentanswerbackendname") != null)
												{
													answerBackendName = question.SelectSingleNode("currentanswerbackendname").Attributes[0].Value;
												}
											}
											//Get backend name from PP Web Table
											else if (brandParadigmPlusVersionDatabaseInfo.IsValid())
											{
												if (brandParadigmPlusVersionDatabaseInfo.Context == BrandParadigmPlusVersionDatabaseInfoContext.Disconnected)
												{
													answerBackendName = brandParadigmPlusVersionDatabaseInfo.LoadMullAnswer(mullValue);
												}
												else
												{
													ppWebDBInfo = new BrandedParadigmPlusDatabaseInfo(BrandedParadigmPlusDatabaseInfoType.MullAnswers, mullValue);
												}
											}
										}
										AddLineItemOption(mullData.WindowSetNumber, 0, 0, MULLS, displayName, sAnswerName, gLineItem, dtLIOptions,
															questionID,  Guid.Empty, mullData.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, mullData.Number, -1,
															null, null, string.Empty, questionBackendName, answerBackendName, quoteStatus, brandParadigmPlusVersionDatabaseInfo, ppWebDBInfo);
									}
									else
									{
										currentAnswerNode = question.SelectSingleNode("currentstringvalue");
										
										if (currentAnswerNode != null)
										{
											sAnswerName = currentAnswerNode.Attributes[0].Value;
										}

										AddLineItemOption(mullData.WindowSetNumber, 0, 0, MULLS, displayName, sAnswerName, gLineItem, dtLIOptions,
														questionID,  Guid.Empty, mullData.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, mullData.Number, -1,
														null, null, string.Empty, questionBackendName, answerBackendName, quoteStatus, brandParadigmPlusVersionDatabaseInfo, null);
										
									}
									
								}
							}
						}

						mulls.Add(mullData);
					}
				}
			}
		}

		/// <summary>
		/// Builds the glass's rectangle from its start and size; startx 10 and width 20 give StartX
		/// 10 and EndX 30. All four elements must exist and be numeric.
		/// </summary>
		private static GlassData GetGlassData(XmlNode glassNode, int glassNumber)
		{
			GlassData glassData = new GlassData();

			glassData.GlassNumber = glassNumber;
			glassData.StartX = Convert.ToDouble(glassNode.SelectSingleNode("startx").Attributes[0].Value);
			glassData.StartY = Convert.ToDouble(glassNode.SelectSingleNode("starty").Attributes[0].Value);
			double glassWidth = Convert.ToDouble(glassNode.SelectSingleNode("width").Attributes[0].Value);
			double glassHeight = Convert.ToDouble(glassNode.SelectSingleNode("height").Attributes[0].Value);
			glassData.EndX = glassData.StartX + glassWidth;
			glassData.EndY = glassData.StartY + glassHeight;

			return glassData;
		}

		/// <summary>
		/// Computes the bar's point on each axis as half of the span, plus the start when that half
		/// is positive; x from 10 to 30 gives 20. Returns the number of the first glass whose
		/// ContainsGrille accepts the point, or 0.
		/// </summary>
		private static int GetGlassNumber(XmlNode grillebar, GlassDataList glasses)
		{
			int currentGlassNumber = 0;

			//Get the position
			double startX = Convert.ToDouble(grillebar.SelectSingleNode("drawstartx").Attributes[0].Value);
			double startY = Convert.ToDouble(grillebar.SelectSingleNode("drawstarty").Attributes[0].Value);
			double endX = Convert.ToDouble(grillebar.SelectSingleNode("drawendx").Attributes[0].Value);
			double endY = Convert.ToDouble(grillebar.SelectSingleNode("drawendy").Attributes[0].Value);
			double gBarPositionX = (endX - startX) / 2;
			double gBarPositionY = (endY - startY) / 2;

			if (gBarPositionX > 0)
			{
				gBarPositionX = gBarPositionX + startX;
			}

			if (gBarPositionY > 0)
			{
				gBarPositionY = gBarPositionY + startY;
			}

			foreach (GlassData glassData in glasses)
			{
				if (glassData.ContainsGrille(gBarPositionX, gBarPositionY))
				{
					currentGlassNumber = glassData.GlassNumber;
					break;
				}
			}

			return currentGlassNumber;
		}

		/// <summary>
		/// Writes the first attribute of the named child as the answer, with the element name as
		/// the question. Nothing is written when the child is missing.
		/// </summary>
		private static void AddData(XmlNode node, string questionName, 
										int windowSet, int window, int glassNumber, string group, 
										Guid lineItemID, ref DataTable dtLIOptions, 
										Guid questionID,  Guid answerID, int windowSetID, 
										int xmlType, int grilleBarNumber, int subUnitNumber, int quoteStatus)
		{
			if (node.SelectSingleNode(questionName) != null)
			{
				string answerName = node.SelectSingleNode(questionName).Attributes[0].Value;

				AddLineItemOption(windowSet, window, glassNumber, group, questionName, answerName,
									lineItemID, dtLIOptions, questionID,  answerID, windowSetID,
									xmlType, grilleBarNumber, 0, subUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
			}
		}
		
		/// <summary>
		/// For each gd entry under GrilleData/gds, uses the text of s, or of f when s is missing or
		/// empty, as the answer, and the text of n as the question, under group Grille Data. An
		/// entry with neither s nor f text writes no row.
		/// </summary>
		private static void AddGrilleData(XmlNode node, int windowSet, int window, int glassNumber, Guid lineItemID, ref DataTable dtLIOptions, int windowSetID, int subUnitNumber, int quoteStatus)
		{
			XmlNode gridXmlData;
			XmlNode temp;
			string grillData = "";

			gridXmlData = node.SelectSingleNode("GrilleData");

			if (gridXmlData != null)
			{
				XmlNode gds = gridXmlData.SelectSingleNode("gds");

				if (gds != null)
				{
					foreach (XmlNode gd in gds.ChildNodes)
					{
						grillData = "";
						temp = gd.SelectSingleNode("s");

						if (temp != null)
						{
							grillData = temp.InnerText;
						}

						if (grillData.Length == 0)
						{
							temp = gd.SelectSingleNode("f");

							if (temp != null)
							{
								grillData = temp.InnerText;
							}
						}


						if (grillData.Length > 0)
						{
							string sName = "";
							temp = gd.SelectSingleNode("n");

							if (temp != null)
							{
								sName = temp.InnerText;
							}

							AddLineItemOption(windowSet, window, glassNumber, "Grille Data", sName, grillData,
												lineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, windowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, subUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
						}

					}
				}
			}
		}

		/// <summary>
		/// Writes the gathered mull data once all window positions are known. A position row is
		/// written only when at least one side is known. Value, type, orientation, height and width
		/// are always written. The name is written when known or when a lookup is pending, and
		/// option and visual indicator when non-empty. All rows carry window 0, glass 0 and the
		/// mull's number.
		/// </summary>
		private static void AddMullInfo(MullDataList mulls, MullLineItemList mullLineItems, ref DataTable dtLIOptions, int quoteStatus, BrandParadigmPlusVersionDatabaseInfo brandParadigmPlusVersionDatabaseInfo)
		{
			foreach (MullData mull in mulls)
			{
				string mullPlacement = GenerateMullPosition(mull);
				Guid gLineItem = mullLineItems.GetLineItemID(mull.ID);

				// A mull with no mapped line item and no default line item gets no rows at all.
				if (gLineItem != Guid.Empty)
				{
					if (mullPlacement.Length > 0)
					{
						AddLineItemOption(mull.WindowSetNumber, 0, 0, MULLS, "mullposition", mullPlacement,
												gLineItem, dtLIOptions,  Guid.Empty,  Guid.Empty, mull.WindowSetID,
												(int)LOConstSQLXmlTypes.agcXmlElem, 0, mull.Number, string.Empty, string.Empty, string.Empty, quoteStatus);
					}

					AddLineItemOption(mull.WindowSetNumber, 0, 0, MULLS, "value", mull.Value.ToString(),
												gLineItem, dtLIOptions,  Guid.Empty,  Guid.Empty, mull.WindowSetID,
												(int)LOConstSQLXmlTypes.agcXmlElem, 0, mull.Number, string.Empty, string.Empty, string.Empty, quoteStatus);

					AddLineItemOption(mull.WindowSetNumber, 0, 0, MULLS, "mulltype", mull.Type.ToString(),
												gLineItem, dtLIOptions,  Guid.Empty,  Guid.Empty, mull.WindowSetID, 
												(int)LOConstSQLXmlTypes.agcXmlElem, 0, mull.Number, string.Empty, string.Empty, string.Empty, quoteStatus);

					AddLineItemOption(mull.WindowSetNumber, 0, 0, MULLS, "mullorientation", mull.Orientation.ToString(),
												gLineItem, dtLIOptions,  Guid.Empty,  Guid.Empty, mull.WindowSetID,
												(int)LOConstSQLXmlTypes.agcXmlElem, 0, mull.Number, string.Empty, string.Empty, string.Empty, quoteStatus);
					
					AddLineItemOption(mull.WindowSetNumber, 0, 0, MULLS, "height", mull.Height.ToString(),
												gLineItem, dtLIOptions,  Guid.Empty,  Guid.Empty, mull.WindowSetID, 
												(int)LOConstSQLXmlTypes.agcXmlElem, 0, mull.Number, string.Empty, string.Empty, string.Empty, quoteStatus);
					
					AddLineItemOption(mull.WindowSetNumber, 0, 0, MULLS, "width", mull.Width.ToString(),
												gLineItem, dtLIOptions,  Guid.Empty,  Guid.Empty, mull.WindowSetID, 
												(int)LOConstSQLXmlTypes.agcXmlElem, 0, mull.Number, string.Empty, string.Empty, string.Empty, quoteStatus);

					if (!string.IsNullOrEmpty(mull.Name) || mull.NeededBrandedPPDBInfo != null)
					{
						AddLineItemOption(mull.WindowSetNumber, 0, 0, MULLS, "mull name", mull.Name,
													gLineItem, dtLIOptions,  Guid.Empty,  Guid.Empty, mull.WindowSetID, 
													(int)LOConstSQLXmlTypes.agcXmlElem, 0, mull.Number, -1,
													null, null, string.Empty, string.Empty, string.Empty, quoteStatus, brandParadigmPlusVersionDatabaseInfo, mull.NeededBrandedPPDBInfo);
					}

					if (!string.IsNullOrEmpty(mull.SelectedMullOption))
					{
						AddLineItemOption(mull.WindowSetNumber, 0, 0, MULLS, "mull option", mull.SelectedMullOption,
													gLineItem, dtLIOptions,  Guid.Empty,  Guid.Empty, mull.WindowSetID, 
													(int)LOConstSQLXmlTypes.agcXmlElem, 0, mull.Number, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (!string.IsNullOrEmpty(mull.VisualIndicator))
					{
						AddLineItemOption(mull.WindowSetNumber, 0, 0, MULLS, "visual indicator", mull.VisualIndicator,
													gLineItem, dtLIOptions,  Guid.Empty,  Guid.Empty, mull.WindowSetID,
													(int)LOConstSQLXmlTypes.agcXmlElem, 0, mull.Number, string.Empty, string.Empty, string.Empty, quoteStatus); 
					}
				}
			}
		}

		/// <summary>
		/// The shorter overloads fill in defaults and pass the call on. This one uses mull number 0
		/// and empty backend names.
		/// </summary>
		private static void AddLineItemOption(int windowSet, int window, int glassNumber, string group, string question, 
												string answer, Guid lineItemID, DataTable dtLIOptions, 
												Guid questionID,  Guid answerID, int windowSetID, 
												int xmlType, int grilleBarNumber, int quoteStatus)
		{
			AddLineItemOption(windowSet, window, glassNumber, group, question, answer, lineItemID,
								dtLIOptions, questionID,  answerID, windowSetID, xmlType, grilleBarNumber, 0, string.Empty, string.Empty, string.Empty, quoteStatus);
		}

		/// <summary>
		/// Adds sub unit number -1, which leaves the SubUnitNumber column unset.
		/// </summary>
		private static void AddLineItemOption(int windowSet, int window, int glassNumber, string group, string question, 
												string answer, Guid lineItemID, DataTable dtLIOptions, 
												Guid questionID,  Guid answerID, int windowSetID, 
												int xmlType, int grilleBarNumber, int mullNumber, string questionGroupBackendName, string questionBackendName, string answerBackendName, int quoteStatus)
		{
			AddLineItemOption(windowSet, window, glassNumber, group, question, answer, lineItemID,
								dtLIOptions, questionID,  answerID, windowSetID, xmlType, grilleBarNumber, mullNumber, -1, questionGroupBackendName, questionBackendName, answerBackendName, quoteStatus);
		}

		/// <summary>
		/// Adds no visibility, no common logic value and no pending database lookup.
		/// </summary>
		private static void AddLineItemOption(int windowSet, int window, int glassNumber, string group, string question,
											string answer, Guid lineItemID, DataTable dtLIOptions,
											Guid questionID,  Guid answerID, int windowSetID,
											int xmlType, int grilleBarNumber, int mullNumber, int subUnitNumber, string questionGroupBackendName, string questionBackendName, string answerBackendName, int quoteStatus)
		{
			AddLineItemOption(windowSet, window, glassNumber, group, question, answer, lineItemID,
							  dtLIOptions, questionID,  answerID, windowSetID, xmlType, grilleBarNumber, mullNumber, subUnitNumber, null, null, questionGroupBackendName, questionBackendName, answerBackendName, quoteStatus, null, null);
        }

		/// <summary>
		/// Creates and adds one row with a new Guid. QuestionGroup and question are cut to 100
		/// characters and the answer to 8000. Guid.Empty IDs, grille bar and mull numbers of 0 or
		/// less, and sub unit numbers below 0 leave their columns unassigned. Visible,
		/// CommonLogicValue, SubUnitNumber and CreationTimeStamp are written only if the table has
		/// those columns, so schemas without them still work. Empty backend names are stored as
		/// DBNull.
		/// </summary>
		private static void AddLineItemOption(int windowSet, int window, int glassNumber, string group, string question, 
												string answer, Guid lineItemID, DataTable dtLIOptions, 
												Guid questionId, Guid answerId, int windowSetID, 
												int xmlType, int grilleBarNumber, int mullNumber, int subUnitNumber,
												bool? visible, int? commonlogicvalue, 
												string questionGroupBackendName, string questionBackendName, string answerBackendName, 
												int quoteStatus,BrandParadigmPlusVersionDatabaseInfo brandParadigmPlusVersionDatabaseInfo, 
												BrandedParadigmPlusDatabaseInfo brandedPPDatabaseInfo)
		{
			DataRow lineItemOptionRow = dtLIOptions.NewRow();
			
			lineItemOptionRow["ID"] = Guid.NewGuid();
			lineItemOptionRow["lineItemID"] = lineItemID;
			lineItemOptionRow["WindowSetNumber"] = windowSet;
			lineItemOptionRow["WindowNumber"] = window;
			lineItemOptionRow["glassNumber"] = glassNumber;

			if (group.Length > 100)
			{
				lineItemOptionRow["QuestionGroup"] = group.Remove(100); 
			}
			else
			{
				lineItemOptionRow["QuestionGroup"] = group; 
			}

			if (question.Length > 100)
			{
				lineItemOptionRow["question"] = question.Remove(100);
			}
			else
			{
				lineItemOptionRow["question"] = question;
			}

			if (answer.Length > 8000)
			{
				lineItemOptionRow["answer"] = answer.Remove(8000);
			}
			else
			{
				lineItemOptionRow["answer"] = answer;
			}

			if (questionId != Guid.Empty)
			{
				lineItemOptionRow["QuestionID"] = questionId;
			}

			if (answerId != Guid.Empty)
			{
				lineItemOptionRow["AnswerID"] = answerId;
			}

			lineItemOptionRow["WindowSetID"] = windowSetID;
			lineItemOptionRow["XmlType"] = xmlType;

			if (grilleBarNumber > 0)
			{
				lineItemOptionRow["GrilleBarNumber"] = grilleBarNumber;
			}

			if (mullNumber > 0)
			{
				lineItemOptionRow["MullNumber"] = mullNumber;
			}

			//Set the subunit number
			if (subUnitNumber > -1 && lineItemOptionRow.Table.Columns.Contains("SubUnitNumber"))
			{ 
				lineItemOptionRow["SubUnitNumber"] = subUnitNumber;
			}

			if (lineItemOptionRow.Table.Columns.Contains("Visible"))
			{
				if (visible != null)
				{
					lineItemOptionRow["Visible"] = Convert.ToBoolean(visible);
				}
				else
				{
					lineItemOptionRow["Visible"] = DBNull.Value;
				}
			}

			if (lineItemOptionRow.Table.Columns.Contains("CommonLogicValue"))
			{
				if (commonlogicvalue != null)
				{
					lineItemOptionRow["CommonLogicValue"] = Convert.ToInt32(commonlogicvalue);
				}
				else
				{
					lineItemOptionRow["CommonLogicValue"] = DBNull.Value;
				}
			}

			if (string.IsNullOrEmpty(questionGroupBackendName))
			{
				lineItemOptionRow["QuestionGroupBackendName"] = DBNull.Value;
			}
			else
			{
				lineItemOptionRow["QuestionGroupBackendName"] = questionGroupBackendName;
			}

			if (string.IsNullOrEmpty(questionBackendName))
			{
				lineItemOptionRow["QuestionBackendName"] = DBNull.Value;
			}
			else
			{
				lineItemOptionRow["QuestionBackendName"] = questionBackendName;
			}

			if (string.IsNullOrEmpty(answerBackendName))
			{
				lineItemOptionRow["AnswerBackendName"] = DBNull.Value;
			}
			else
			{
				lineItemOptionRow["AnswerBackendName"] = answerBackendName;
			}

			lineItemOptionRow["QuoteStatus"] = quoteStatus;

			if (lineItemOptionRow.Table.Columns.Contains("CreationTimeStamp"))
				lineItemOptionRow["CreationTimeStamp"] = DateTime.Now;

			dtLIOptions.Rows.Add(lineItemOptionRow);

			// The pending lookup is registered after the row is in the table, so the brand
			// database object can fill in that row's values later. A non-null lookup therefore
			// needs a non-null brand object.
			if (brandedPPDatabaseInfo != null)
			{
				//Add this to the object so it can be resolved later
				brandParadigmPlusVersionDatabaseInfo.AddInfo(brandedPPDatabaseInfo, lineItemOptionRow);
			}
        }

        /// <summary>
        /// Builds an empty table with every column AddLineItemOption can write, including the
        /// optional ones. It serves callers that fill options without loading the schema from the
        /// database.
        /// </summary>
        public static DataTable GetLineItemOptionsDataTableForDisconnectedContext()
        {
            //Create new empty data table
            DataTable dtLIOptions = new DataTable
            {
                Columns =
                {
                    {"ID", typeof (Guid)},
                    {"lineItemID", typeof (Guid)},
                    {"WindowSetNumber", typeof (Int32)},
                    {"WindowNumber", typeof (Int32)},
                    {"glassNumber", typeof (Int32)},
                    {"QuestionGroup", typeof (string)},
                    {"Question", typeof (string)},
                    {"Answer", typeof (string)},
                    {"QuestionID", typeof (Guid)},
                    {"AnswerID", typeof (Guid)},
                    {"WindowSetID", typeof (Int32)},
                    {"XmlType", typeof (Int32)},
                    {"GrilleBarNumber", typeof (Int32)},
                    {"MullNumber", typeof (Int32)},
                    {"SubUnitNumber", typeof (Int32)},
                    {"Visible", typeof (Boolean)},
                    {"CommonLogicValue", typeof (Int16)},
                    {"QuestionGroupBackendName", typeof (string)},
                    {"QuestionBackendName", typeof (string)},
                    {"AnswerBackendName", typeof (string)},
                    {"QuoteStatus", typeof (Int32)},
                    {"CreationTimeStamp", typeof(DateTime)}
                }
            };

            return dtLIOptions;
        }

		/// <summary>
		/// Joins the known sides with "; " in the order left, right, bottom, top. LeftWindowNumber
		/// 2 and RightWindowNumber 3 give "Right of window 2; Left of window 3". With no known side
		/// the result is an empty string.
		/// </summary>
		private static string GenerateMullPosition(MullData mull)
		{
			string mullPosition = "";

			if (mull.LeftWindowNumber > 0)
			{
				mullPosition = "Right of window " + mull.LeftWindowNumber.ToString();
			}

			if (mull.RightWindowNumber > 0)
			{
				if (mullPosition.Length > 0)
				{
					mullPosition = mullPosition + "; ";
				}

				mullPosition = mullPosition + "Left of window " + mull.RightWindowNumber.ToString();
			}

			if (mull.BottomWindowNumber > 0)
			{
				if (mullPosition.Length > 0)
				{
					mullPosition = mullPosition + "; ";
				}

				mullPosition = mullPosition + "Above of window " + mull.BottomWindowNumber.ToString();
			}

			if (mull.TopWindowNumber > 0)
			{
				if (mullPosition.Length > 0)
				{
					mullPosition = mullPosition + "; ";
				}

				mullPosition = mullPosition + "Below window " + mull.TopWindowNumber.ToString();
			}

			return mullPosition;
		}

		/// <summary>
		/// Records one window or sub unit for the relationship and extra-data rows, and does
		/// nothing when the list was not created. Missing elements leave the unit's defaults, and a
		/// numberofunits value that does not parse gives 0.
		/// </summary>
		private static void AddWindowData(XmlNode windowNode, int windowSet, int window, int windowSetID, Guid lineItemID, ref WindowUnitList windowUnits, int subUnitNumber,
										  string windowsetDisplayName, string windowsetBackendName)
		{
			if (windowUnits != null)
			{
                WindowUnit data = new WindowUnit();
                data.WindowNumber = window;
                data.WindowSetNumber = windowSet;
                data.WindowSetID = windowSetID;
                data.LineItemID = lineItemID;

				XmlNode node = windowNode.SelectSingleNode("width");
				if (node != null)
				{
					data.Width = Convert.ToDouble(node.Attributes[0].Value);
				}
				node = windowNode.SelectSingleNode("startx");
				if (node != null)
				{
					data.StartX = Convert.ToDouble(node.Attributes[0].Value);
				}
				node = windowNode.SelectSingleNode("producttype");
				if (node != null)
				{
					data.ProductType = node.Attributes[0].Value;
				}
				node = windowNode.SelectSingleNode("seriesid");
				if (node != null)
				{
					data.SeriesID = node.Attributes[0].Value;
				}
				node = windowNode.SelectSingleNode("windowlocation");
				if (node != null)
				{
					data.WindowLocation = node.Attributes[0].Value;
				}
				node = windowNode.SelectSingleNode("height");
				if (node != null)
				{
					data.Height = Convert.ToDouble(node.Attributes[0].Value);
				}
				node = windowNode.SelectSingleNode("shortdescription");
				if (node != null)
				{
					data.ShortDescription = node.Attributes[0].Value;
				}
				node = windowNode.SelectSingleNode("facing");
				if (node != null)
				{
					data.Facing = node.Attributes[0].Value;
				}
				node = windowNode.SelectSingleNode("windowtype");
				if (node != null)
				{
					data.WindowType = node.Attributes[0].Value;
				}
                node = windowNode.SelectSingleNode("visualindicator");
                if (node != null)
                {
                    data.VisualIndicator = node.Attributes[0].Value;
                }

                node = windowNode.SelectSingleNode("numberofunits");
				if(node != null)
				{
					int iTemp;
					int.TryParse(node.Attributes[0].Value, out iTemp);
					data.NumberOfUnits = iTemp;
				}

				data.SubUnitNumber = subUnitNumber;

				// Sub unit type and name are read only for sub units, whose number is 0 or above;
				// top-level windows pass -1.
				if (subUnitNumber > -1)
				{
					node = windowNode.SelectSingleNode("subunittype");
					if (node != null)
					{
						data.SubUnitType = node.Attributes[0].Value;
					}
					node = windowNode.SelectSingleNode("subunitname");
					if (node != null)
					{
						data.SubUnitName = node.Attributes[0].Value;
					}
				}

				data.WindowsetBackendName = windowsetBackendName;
				data.WindowsetDisplayName = windowsetDisplayName;
				
				windowUnits.Add(data);
			}
		}

		/// <summary>
		/// Needs at least two units. After the relationships are computed, writes a row for each
		/// side with a non-zero window number, at glass 0 and the unit's sub unit number.
		/// </summary>
		private static void AddUnitRelationships(WindowUnitList windowUnits, ref DataTable dtLIOptions, int quoteStatus)
		{
			if (windowUnits.Count > 1)
			{
				UpdateUnitRelationships(ref windowUnits);

				//Add the window information
				foreach (WindowUnit unit in windowUnits)
				{
					if (unit.LeftWindow > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, 0, UNITRELATIONSHIPS, "Left Relationship", unit.LeftWindow.ToString(),
										  unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.RightWindow > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, 0, UNITRELATIONSHIPS, "Right Relationship", unit.RightWindow.ToString(),
										  unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.TopWindow > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, 0, UNITRELATIONSHIPS, "Top Relationship", unit.TopWindow.ToString(),
										  unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.BottomWindow > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, 0, UNITRELATIONSHIPS, "Bottom Relationship", unit.BottomWindow.ToString(),
										  unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
				}
			}
		}

		/// <summary>
		/// Writes a Window Data row for each filled field. Text fields need non-empty values, and
		/// numeric fields must be above 0.
		/// </summary>
		private static void AddOtherWindowData(WindowUnitList windowUnits, int glassNumber, ref DataTable dtLIOptions, int quoteStatus)
		{
			if (windowUnits.Count > 0)
			{
				foreach (WindowUnit unit in windowUnits)
				{
					if (unit.ProductType.Length > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Product Type", unit.ProductType, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.SeriesID.Length > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Series ID", unit.SeriesID, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.WindowLocation.Length > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Window Location", unit.WindowLocation, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.ShortDescription.Length > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Short Description", unit.ShortDescription, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.WindowType.Length > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Window Type", unit.WindowType, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.Facing.Length > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Facing", unit.Facing, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.Height > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Height", unit.Height.ToString(), unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.Width > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Width", unit.Width.ToString(), unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.NumberOfUnits > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Number of Units", unit.NumberOfUnits.ToString(), unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.SubUnitType.Length > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Subunit Type", unit.SubUnitType, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (unit.SubUnitName.Length > 0)
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Subunit Name", unit.SubUnitName, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (!string.IsNullOrEmpty(unit.WindowsetBackendName))
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Windowset Backend Name", unit.WindowsetBackendName, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}
					if (!string.IsNullOrEmpty(unit.WindowsetDisplayName))
					{
						AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Windowset Display Name", unit.WindowsetDisplayName, unit.LineItemID, dtLIOptions, Guid.Empty,  Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
					}

                    if (!string.IsNullOrEmpty(unit.VisualIndicator))
                    {
                        AddLineItemOption(unit.WindowSetNumber, unit.WindowNumber, glassNumber, WINDOW_DATA, "Visual Indicator", unit.VisualIndicator, unit.LineItemID, dtLIOptions, Guid.Empty, Guid.Empty, unit.WindowSetID, (int)LOConstSQLXmlTypes.agcXmlElem, 0, 0, unit.SubUnitNumber, string.Empty, string.Empty, string.Empty, quoteStatus);
                    }
                }
			}
		}

		/// <summary>
		/// The first pass links each unit with the next one in the list when both are in the same
		/// window set: the first gets RightWindow and the second gets LeftWindow. For example,
		/// windows 1 and 2 in set 1 followed by window 3 in set 2 give window 1 Right 2 and window
		/// 2 Left 1, and no link between 2 and 3.
		/// </summary>
		private static void UpdateUnitRelationships(ref WindowUnitList windowUnits)
		{
			int count = windowUnits.Count - 1;

			//First iteration processes the left and right
			for (int i = 0; i < count; i++)
			{
				if (windowUnits[i].WindowSetNumber == windowUnits[i + 1].WindowSetNumber)
				{
					windowUnits[i].RightWindow = windowUnits[i + 1].WindowNumber;
					windowUnits[i + 1].LeftWindow = windowUnits[i].WindowNumber;
				}
			}

			double xrNode2 = 0;

			//Second iteration processes the top and bottom
			for (int i = 0; i < windowUnits.Count; i++)
			{
				// In the second pass, unit i is linked to each unit j in the next window set
				// number whose horizontal span overlaps i's: i gets TopWindow and j gets
				// BottomWindow, and only the first match is kept on each side. A span from 0 to 30
				// and one from 20 to 60 overlap; spans that only touch at 30 do not, because both
				// comparisons are strict.
				xrNode2 = windowUnits[i].StartX + windowUnits[i].Width;

				//Go to the next window set
				for (int j = 0; j < windowUnits.Count; j++)
				{
					//Determine if it is cascading
					if (windowUnits[i].WindowSetNumber == (windowUnits[j].WindowSetNumber - 1)
						&& ((windowUnits[j].StartX + windowUnits[j].Width) > windowUnits[i].StartX)
						&& (xrNode2 > windowUnits[j].StartX))
					{
						if (windowUnits[i].TopWindow == 0)
						{
							windowUnits[i].TopWindow = windowUnits[j].WindowNumber;
						}

						if (windowUnits[j].BottomWindow == 0)
						{
							windowUnits[j].BottomWindow = windowUnits[i].WindowNumber;
						}
					}
				}
			}
		}

		
		/// <summary>
		/// Returns the value of the named child's first attribute, or an empty string when the
		/// child is missing.
		/// </summary>
		private static string GetNodeAttribute(XmlNode questionNode, string answerName)
		{
			var node = questionNode.SelectSingleNode(answerName);
			if (node == null)
			{
				return string.Empty;
			}
			else
			{
				return node.Attributes[0].Value;
			}
		}

        #endregion


	}
}

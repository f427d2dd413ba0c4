/*
 * Rebuilds a window group from its saved XML document and returns the messages gathered while
 * loading. The document element supplies group settings first; then each child of "windowsets" is
 * fetched from the data access layer or created as a custom set and loaded. After that come sub
 * units, mulls, mull-window links, grilles, mull window groups, dimensions and tip-to-tip
 * dimensions, each matched to objects already built. Later steps depend on earlier ones: mulls
 * need the loaded window sets, and groupings need CalcMullWindowGroups to have run. Conversion
 * errors and message text from every stage are kept and turned into one XML string at the end.
 */
namespace WeltaRia
{
	public partial class WindowGroup : AWindowGroup
	{
		/// <summary>
		/// Returns the concatenated message XML from all stages, wrapped in a messages element only
		/// when writeMessagesNode is true. NewLineItemIDs swaps stored IDs for new GUIDs, and
		/// CheckPKUpdate turns on conversion-error reporting when a stored answer or option no
		/// longer exists.
		/// </summary>
		public sealed override string LoadSerialization(System.Xml.XmlDocument myXmlDocument, bool CheckPKUpdate, bool NewLineItemIDs, ZALDETIA.CommonLibrary.Preferences.clsPreferencesList oPrefs, bool writeMessagesNode)
		{
			// Opens a trace scope that EndDebugTrace closes just before the return.
			WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup LoadSerialization");

			// Set for the whole load and cleared once the messages are built.
			LoadingConfiguration = true;

			// An empty preferences list stands in for null, so every nested LoadSerialization call
			// gets a usable object.
			if (oPrefs == null)
			{
				oPrefs = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();
			}

			// Numbers in the XML are parsed with this provider. It stays invariant unless a
			// CultureInfo attribute is found below.
			System.IFormatProvider iCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

			// The first child of the document element is checked before the document element
			// itself. If both carry CultureInfo, the document element's value wins because it is
			// read last.
			System.Xml.XmlNode rootNode = myXmlDocument.DocumentElement.FirstChild;
			System.Xml.XmlNode xnTempNode;

			try
			{
				for (int ii = 0; ii < rootNode.Attributes.Count; ii++)
				{
					if (rootNode.Attributes[ii].Name == "CultureInfo")
					{
						// The culture name is used as stored. If the name is invalid, or the first
						// child has no attributes collection, the exception skips the rest of the
						// try block and iCultureInfo keeps the last culture set.
						iCultureInfo = new System.Globalization.CultureInfo(rootNode.Attributes[ii].Value, true);
					}
				}
				rootNode = myXmlDocument.DocumentElement;

				for (int kk = 0; kk < rootNode.Attributes.Count; kk++)
				{
					if (rootNode.Attributes[kk].Name == "CultureInfo")
					{
						iCultureInfo = new System.Globalization.CultureInfo(rootNode.Attributes[kk].Value, true);
					}
				}
			}
			catch
			{
				// unable to read invariant culture info code will just work on the machines existing culture settings
			}

			// Reused for every mull, dimension and tip-to-tip entry, and reset to Guid.Empty
			// whenever an entry has no currentanswerid.
			System.Guid currentAnswerID = System.Guid.Empty;

			// Start 5.1 billofmaterialsvalue
			bool bUsePreExistingCommonGrilles = false;
			// Stays -1 when the matching common grille check is not run or reports nothing found.
			int iHorzCommGrNumApp = -1;
			int iVertCommGrNumApp = -1;
			// Collects message fragments from window sets, sub units, the library object and the
			// PK version XML, in that order.
			System.Text.StringBuilder messageXML = new System.Text.StringBuilder();
			// Every conversion error from mulls, options, question groups, dimensions, grilles and
			// the library object goes here; GeneratePKVersionXML turns them into XML at the end.
			PKConversionErrorList newConversionErrors = new PKConversionErrorList();
			bool bConfigValueClassic = false;
			bool bConfigUseMeasuredConfiguration = false;
			// Index of the window set being loaded. With windowSets empty at the start,
			// windowSets[iWindowsetCounter - 1] is the set loaded just before the current one.
			int iWindowsetCounter = 0;
			// Position in windowSets used to resolve mulls saved without a WSID. It advances only
			// for mulls that have a current answer.
			int iSplitterSet = 0;
			System.Xml.XmlNode ConfigValue;
			System.Xml.XmlNode xmlNode = myXmlDocument.DocumentElement;
			// The leading "//" makes this a search of the whole document, unlike the child lookups
			// below. An edivalue element anywhere turns on the classic path.
			ConfigValue = xmlNode.SelectSingleNode("//edivalue");
			if (ConfigValue != null)
			{
				bConfigValueClassic = true;
			}
			// bool.Parse accepts only "True" or "False" in any case; any other text throws.
			ConfigValue = xmlNode.SelectSingleNode("EDIGenerateMulls");
			if (ConfigValue != null)
			{
				bConfigUseMeasuredConfiguration = bool.Parse(ConfigValue.InnerText);
			}
			if (bConfigValueClassic)
			{
				// The && short-circuits: when no common grille app is found,
				// HasCommonGrillePattern is not called and iVertCommGrNumApp stays -1.
				bUsePreExistingCommonGrilles = HasCommonGrilleApp(xmlNode, out iHorzCommGrNumApp) && HasCommonGrillePattern(xmlNode, out iVertCommGrNumApp);
			}
			// End 5.1 billofmaterialsvalue

			ConfigValue = xmlNode.SelectSingleNode("ID");
			// When IDs are kept and the ID element is missing, the group keeps whatever ID it
			// already had.
			if (NewLineItemIDs)
			{
				// used for duplicating a quote line item (not order)
				ID = System.Guid.NewGuid();
			}
			else
			{
				if (ConfigValue != null)
				{
					ID = new System.Guid(ConfigValue.InnerText);
				}
			}

			ConfigValue = xmlNode.SelectSingleNode("rotationangle");
			if (ConfigValue != null)
			{
				// The angle comes from the "value" attribute, not the element text, and is parsed
				// with the chosen culture.
				RotationAngle = float.Parse(ConfigValue.Attributes["value"].Value, iCultureInfo);
			}

			ConfigValue = xmlNode.SelectSingleNode("ConfiguratorPostProcessData");
			if (ConfigValue != null)
			{
				ConfiguratorPostProcessData = ConfigValue.InnerText;
			}

			ConfigValue = xmlNode.SelectSingleNode("ShowWindowSetDimensionsFirstOnUXConfigurator");
			if (ConfigValue != null)
			{
				// Stored as an integer, where any nonzero value means true; "1" becomes true and
				// "0" becomes false.
				ShowWindowSetDimensionsFirstOnUXConfigurator = System.Convert.ToBoolean(int.Parse(ConfigValue.InnerText));
			}

			ConfigValue = xmlNode.SelectSingleNode("CalculateStartYsVersion");
			if (ConfigValue != null)
			{
				// The stored integer is cast to the enum without a range check. A missing element
				// selects Original.
				m_eCalculateStartYsVersion = (CalculateStartYsVersions)int.Parse(ConfigValue.InnerText);
			}
			else
			{
				m_eCalculateStartYsVersion = CalculateStartYsVersions.Original;
			}

			// The PK-managed flag is read only for versions other than Original, so under Original
			// it keeps its existing value.
			if (m_eCalculateStartYsVersion != CalculateStartYsVersions.Original)
			{
				ConfigValue = xmlNode.SelectSingleNode("StartYCalculationsMullGenerationPKManaged");
				if (ConfigValue != null)
				{
					StartYCalculationsMullGenerationPKManaged = System.Convert.ToBoolean(ConfigValue.InnerText);
				}
			}

			ConfigValue = xmlNode.SelectSingleNode("MullingWorkflow");
			if (ConfigValue != null)
			{
				// When the element is absent the workflow keeps its current value, which the first
				// loop below may then infer.
				m_eMullingWorkflow = (MullingWorkflows)int.Parse(ConfigValue.InnerText);
			}

			// The windowsets element is used without a null check, so a document without it fails
			// at the loop below.
			xnTempNode = xmlNode.SelectSingleNode("windowsets");

			if (writeMessagesNode)
			{
				messageXML.Append("<messages>");
			}

			// Infers the workflow only while it is NotSet and no sets are loaded yet. The first
			// iteration sets it whenever there is more than one set, so in practice only the first
			// windowset decides. For example, three sets with no custom mulling flag give
			// Intelligent, while a single set without the flag leaves NotSet.
			foreach (System.Xml.XmlNode xnWindowSet in xnTempNode.ChildNodes)
			{
				// Because windowSets.Count must be zero, a group that already holds window sets
				// never infers a workflow here.
				if (m_eMullingWorkflow == MullingWorkflows.NotSet && windowSets.Count == 0)
				{
					ConfigValue = xnWindowSet.SelectSingleNode("custommulling");
					if ((ConfigValue != null)
						&& System.Convert.ToBoolean(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value)))
					{
						// The custommulling value attribute must be convertible by
						// Convert.ToBoolean, such as "True" or "False".
						m_eMullingWorkflow = MullingWorkflows.CustomMullingGrid;
					}
					else if (xnTempNode.ChildNodes.Count > 1)
					{
						// Reached only when the first set is not custom mulled and there are at
						// least two windowset entries.
						m_eMullingWorkflow = MullingWorkflows.Intelligent;
					}
				}
			}

			System.Xml.XmlNode ChildWindows;

			// Second pass over the same nodes: builds and loads each set in document order, so
			// list positions match the XML order.
			foreach (System.Xml.XmlNode xnWindowSet in xnTempNode.ChildNodes)
			{
				ConfigValue = xnWindowSet.SelectSingleNode("wsid");
				// The wsid element and its capitalised "Value" attribute are required here. A
				// missing node throws before any set is built.
				int iWSID = int.Parse(ConfigValue.Attributes["Value"].Value);
				AWindowset aws;
				// A WSID of zero or more names a product set in the database; -1 marks a custom
				// set built locally.
				if (iWSID > -1)
				{
					aws = (AWindowset)odataaccess.GetWindowSet(iWSID, true);
					if (aws == null)
					{
						// Loading stops for the whole group, and the WSID is put in the message so
						// the missing product can be identified.
						throw new ZALDETIA.CommonLibrary.MissingWindowsetException(WeltaRia.WindowClassLibraryResources.Strings.ProductUsedInThisConfigurationIsNotAvailable + " (WSID " + iWSID.ToString() + ")");
					}
					// we need to set the parent ahead of load serialization so that we can validate x offset ref types
					// prior to validation, the x offset ref windowset object won't exist yet
					aws.ParentWindowGroup = this;
				}
				else
				{
					// Custom sets need the data access object set by hand, because they do not
					// come from odataaccess.
					aws = new Windowset();
					aws.ParentWindowGroup = this;
					aws.DataAccess = odataaccess;
				}
				// The set is added before its own LoadSerialization runs, so it is already in
				// windowSets during its load.
				windowSets.Add(aws);
				// The measured, classic and common-grille flags worked out above are passed to
				// each set's load.
				messageXML.Append(aws.LoadSerialization(xnWindowSet, CheckPKUpdate, oPrefs, bConfigUseMeasuredConfiguration, bConfigValueClassic, bUsePreExistingCommonGrilles));

				// 3888 condition big pre 3789 driver the other conditions protect us in a pre mulltype installation
				// generated quotes
				if (bConfigValueClassic && windowSets.Count > 1 && !bConfigUseMeasuredConfiguration)
				{
					// Uses the horizontal mull defined for the current set's WSID and fits it
					// between this set and the one loaded before it.
					Mull m = (Mull)odataaccess.GetWindowSetHMull(iWSID);
					LibraryObject.InitializeMull(m, this, aws);
					MullHelper mHelper = new MullHelper(m, this, aws);
					mHelper.EnsureValid(false);
					// The mull starts at the larger StartX, sits on the previous set's bottom edge
					// and takes the smaller width. For example, a previous set at X 0, Y 0, width
					// 36, height 48 and a current set at X 6, width 24 give a mull at X 6, Y 48,
					// width 24.
					m.StartX = aws.StartX > windowSets[iWindowsetCounter - 1].StartX ? aws.StartX : windowSets[iWindowsetCounter - 1].StartX;
					m.StartY = windowSets[iWindowsetCounter - 1].StartY + windowSets[iWindowsetCounter - 1].Height;
					m.Width = aws.Width > windowSets[iWindowsetCounter - 1].Width ? windowSets[iWindowsetCounter - 1].Width : aws.Width;

					// Window links are set in both directions. The set is added to TopWindowSets
					// once per window, so a set with three windows appears three times.
					foreach (AWindow w in aws.Windows)
					{
						w.BottomMull = m;
						m.TopWindows.Add(w);
						m.TopWindowSets.Add(aws);
					}
					// The previous set's windows are linked through TopMull, the reverse of the
					// current set's BottomMull links.
					foreach (AWindow w in windowSets[iWindowsetCounter - 1].Windows)
					{
						w.TopMull = m;
						m.BottomWindows.Add(w);
						// The top list gets the current set (aws) and the bottom list gets the
						// previous set.
						m.BottomWindowSets.Add(windowSets[iWindowsetCounter - 1]);
					}

					// These generated mulls go into mulls, while mulls read from the "mulls"
					// element go into hmulls.
					mulls.Add(m);
				}

				// Incremented for every set, whether or not a mull was generated.
				iWindowsetCounter++;
			}

			ConfigValue = xmlNode.SelectSingleNode("additionallines");
			if (ConfigValue != null)
			{
				foreach (System.Xml.XmlNode xnAdditionalLine in ConfigValue.ChildNodes)
				{
					// Each child's first attribute must be a GUID string. The IDs are appended to
					// the existing list, which is not cleared first.
					alAdditionalLinesIDs.Add(new System.Guid(xnAdditionalLine.Attributes[0].Value));
				}
			}

			ConfigValue = xmlNode.SelectSingleNode("subunits");
			if (ConfigValue != null)
			{
				foreach (System.Xml.XmlNode xnWindow in ConfigValue.SelectNodes("window"))
				{
					AWindow w = null;
					// The window is created inside Window.LoadSerialization through the ref
					// argument, with no parent window set passed.
					messageXML.Append(Window.LoadSerialization(ref w, xnWindow, CheckPKUpdate, odataaccess, null, oPrefs, bConfigValueClassic, true));
					SubUnits.Add(w);
				}
			}

			xnTempNode = xmlNode.SelectSingleNode("mulls");
			// Reset so mulls without a WSID are resolved against window sets starting from the
			// first one.
			iSplitterSet = 0;
			if (xnTempNode != null)
			{
				foreach (System.Xml.XmlNode xnMull in xnTempNode.ChildNodes)
				{
					// Defaults used when a mull has no wsid or mullorientation element: a custom
					// horizontal mull.
					int iWSID = -1;
					MullOrientations orient = MullOrientations.Horizontal;

					ChildWindows = xnMull.SelectSingleNode("wsid");
					if (ChildWindows != null)
					{
						iWSID = int.Parse(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}
					ChildWindows = xnMull.SelectSingleNode("mullorientation");
					if (ChildWindows != null)
					{
						orient = (MullOrientations)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					Mull m;
					// A WSID selects the set's horizontal or vertical database mull, based on the
					// stored orientation.
					if (iWSID > -1)
					{
						if (orient == MullOrientations.Horizontal)
						{
							m = (Mull)odataaccess.GetWindowSetHMull(iWSID);

						}
						else
						{
							m = (Mull)odataaccess.GetWindowSetVMull(iWSID);
						}
					}
					else
					{
						// could be custom or configurator added
						if (windowSets[iSplitterSet].WSID > -1)
						{
							// assume its a h mull we need the orientation info
							m = (Mull)odataaccess.GetWindowSetHMull(windowSets[iSplitterSet].WSID);
						}
						else
						{
							// Used when neither the mull nor the window set at iSplitterSet has a
							// WSID. The new custom mull is horizontal whatever the stored
							// orientation; mullorientation is applied from the XML further down.
							m = MullCreationHelper.CreateNewCustomMull(MullOrientations.Horizontal);
						}
					}

					// A null mull means the data access layer has no mull for this WSID. A plain
					// mull is built from the stored orientation and, when stored, the mull type.
					if (m == null)
					{
						// de-syncronized db
						m = new Mull(orient);
						ChildWindows = xnMull.SelectSingleNode("mulltype");
						if (ChildWindows != null)
						{
							m.MullType = (MullTypes)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
						}
					}

					// Always overwritten with the stored WSID. A mull found through
					// windowSets[iSplitterSet] therefore still ends up with -1.
					m.WSID = iWSID;
					ChildWindows = xnMull.SelectSingleNode("mullid");
					// The mullid element is read without a null check, so every saved mull is
					// expected to have one.
					System.Guid multid = new System.Guid(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					m.MullID = multid;

					ChildWindows = xnMull.SelectSingleNode("answeredby");
					if (ChildWindows != null)
					{
						// Each answered-by field is stored as an integer and cast to AnsweredBy
						// without a range check.
						m.AnsweredBy = (AnsweredBy)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					ChildWindows = xnMull.SelectSingleNode("mullvalueansweredby");
					if (ChildWindows != null)
					{
						m.MullValueAnsweredBy = (AnsweredBy)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					ChildWindows = xnMull.SelectSingleNode("mulltypeansweredby");
					if (ChildWindows != null)
					{
						m.MullTypeAnsweredBy = (AnsweredBy)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					ChildWindows = xnMull.SelectSingleNode("mulloptionansweredby");
					if (ChildWindows != null)
					{
						m.MullOptionAnsweredBy = (AnsweredBy)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					ChildWindows = xnMull.SelectSingleNode("mullmirroransweredby");
					if (ChildWindows != null)
					{
						m.MullMirrorAnsweredBy = (AnsweredBy)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					ChildWindows = xnMull.SelectSingleNode("visualindicator");
					if (ChildWindows != null)
					{
						m.VisualIndicator = GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value);
					}

					// A missing currentanswerid resets the shared variable, so a value from an
					// earlier mull is never reused.
					ChildWindows = xnMull.SelectSingleNode("currentanswerid");
					if (ChildWindows != null)
					{
						currentAnswerID = new System.Guid(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}
					else
					{
						currentAnswerID = System.Guid.Empty;
					}
					if (currentAnswerID != System.Guid.Empty)
					{
						ChildWindows = xnMull.SelectSingleNode("answername");
						string tempAnswername;
						if (ChildWindows != null)
						{
							tempAnswername = GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value);
						}
						else
						{
							// "Unknown" is used only as text in conversion errors.
							tempAnswername = "Unknown";
						}
						bool bFound = false;
						// Only a stored answer ID that is still among the mull's answers is
						// restored; the first match wins.
						foreach (WeltaRia.Answer ans in m.Answers)
						{
							if (ans.ID == currentAnswerID)
							{
								//force answer to the mull
								m.CurrentAnswer = ans;
								bFound = true;
								break;
							}
						}
						// When the answer is gone, CurrentAnswer is not cleared; it keeps whatever
						// the mull held before.
						if ((CheckPKUpdate) && (!bFound))
						{
							PKConversionErrors err = new PKConversionErrors();
							// Horizontal mulls report the height question name and vertical ones
							// the width question. The orientation read here is the mull's own,
							// before the stored one is applied below.
							string qname = m.MullOrientation == MullOrientations.Horizontal ? ParadigmPlusAppConfig.MullHeightQuestionName : ParadigmPlusAppConfig.MullWidthQuestionName;
							err.ErrorMessage = System.String.Format(WeltaRia.WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, tempAnswername, qname);
							err.ObjectName = tempAnswername;
							err.PKConversionError = PKConversionErrorsType.QuestionAnswer;
							err.PKConversionErrorLevel = PKConversionErrorLevels.RemovedAnswer;
							newConversionErrors.Add(err);
						}
						// Advances for every answered mull, found or not. For example, two
						// answered mulls without a WSID use windowSets[0] and windowSets[1] in
						// turn.
						iSplitterSet++;
					}
					else
					{
						// A mull saved without an answer has any answer it came with removed.
						m.CurrentAnswer = null;
					}

					ChildWindows = xnMull.SelectSingleNode("locked");
					if (ChildWindows != null)
					{
						m.Locked = System.Convert.ToBoolean(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					ChildWindows = xnMull.SelectSingleNode("value");
					// The value, width and height elements are read without null checks and parsed
					// with the chosen culture.
					m.Value = (float)System.Convert.ToDouble(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value), iCultureInfo);

					ChildWindows = xnMull.SelectSingleNode("startx");
					if (ChildWindows != null)
					{
						m.StartX = (float)System.Convert.ToDouble(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value), iCultureInfo);
					}

					ChildWindows = xnMull.SelectSingleNode("starty");
					if (ChildWindows != null)
					{
						m.StartY = (float)System.Convert.ToDouble(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value), iCultureInfo);
					}

					ChildWindows = xnMull.SelectSingleNode("width");
					m.Width = (float)System.Convert.ToDouble(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value), iCultureInfo);

					ChildWindows = xnMull.SelectSingleNode("height");
					m.Height = (float)System.Convert.ToDouble(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value), iCultureInfo);

					ChildWindows = xnMull.SelectSingleNode("CompareValueTolerance");
					if (ChildWindows != null)
					{
						m.CompareValueTolerance = (float)System.Convert.ToDouble(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value), iCultureInfo);
					}
					// Keeps the loaded position and size as the mull's previous box.
					m.PreviousBox = new DorroTo.RenderControl.ZALDETIARectangleF(m.StartX, m.StartY, m.Width, m.Height);

					ChildWindows = xnMull.SelectSingleNode("mullorientation");
					if (ChildWindows != null)
					{
						// The stored orientation and type replace whatever the database or custom
						// mull supplied.
						m.MullOrientation = (MullOrientations)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					ChildWindows = xnMull.SelectSingleNode("mulltype");
					if (ChildWindows != null)
					{
						m.MullType = (MullTypes)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					ChildWindows = xnMull.SelectSingleNode("visible");
					if (ChildWindows != null)
					{
						m.Visible = System.Convert.ToBoolean(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
					}

					// These extra mull fields are read only when the extended mull database
					// structure is turned on.
					if (m_oParadigmPlusAppConfig.UseExtendedMullDatabaseStructure)
					{
						// this should be pretty safe to have in V6, however if there's a problem we'll use the versionID and attribute indexer to avoid the problem
						ChildWindows = xnMull.SelectSingleNode("MullCustomAnswer");
						if (ChildWindows != null)
						{
							m.MullCustomAnswer = (MullCustomAnswer)System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
						}
						ChildWindows = xnMull.SelectSingleNode("customvalue");
						if (ChildWindows != null)
						{
							// Boolean.Parse throws on anything other than "True" or "False".
							m.IsCustom = System.Boolean.Parse(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
						}

						ChildWindows = xnMull.SelectSingleNode("xmullquestions");
						if (ChildWindows != null)
						{
							m.LoadQuestionSerialization(ChildWindows);
						}

						// Factory mulls carry no selected option; every other type tries to
						// restore one.
						if (m.MullType != MullTypes.FactoryMull)
						{
							ChildWindows = xnMull.SelectSingleNode("selectedmulloption");
							if (ChildWindows != null)
							{
								string description = "";
								int id = System.Convert.ToInt32(GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Value));
								// The Alternate attribute holds the option description, used only
								// in the error text.
								description = GetAttrValue(ChildWindows, (int)DBAttributeIndexer.Alternate);
								bool found = false;
								// Options are matched by their MullID against the stored integer.
								foreach (MullOption option in m.MullOptions)
								{
									if (option.MullID == id)
									{
										m.SelectedMullOption = option;
										found = true;
										break;
									}
								}
								// Reported only when checking PK updates, using the same
								// removed-answer form as mull answers.
								if ((CheckPKUpdate) && (!found))
								{
									PKConversionErrors err = new PKConversionErrors();
									err.ErrorMessage = System.String.Format(WeltaRia.WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, description, ParadigmPlusAppConfig.MullOptionQuestionName);
									err.ObjectName = description;
									err.PKConversionError = PKConversionErrorsType.QuestionAnswer;
									err.PKConversionErrorLevel = PKConversionErrorLevels.RemovedAnswer;
									newConversionErrors.Add(err);
								}
								// Falls back to the first option when nothing is selected and
								// options exist, whether or not an error was logged.
								if ((m.SelectedMullOption == null) && (m.MullOptions.Count > 0))
								{
									m.SelectedMullOption = m.MullOptions[0];
								}
							}
						}
						else
						{
							// Factory mulls lose any answer or option and are marked custom.
							m.CurrentAnswer = null;
							m.IsCustom = true;
							m.SelectedMullOption = null;
						}
					}

					// Lets the library object read its own per-mull data from the same node, after
					// the standard fields are set.
					libraryobject.LoadMullPKSerialization(m, xnMull);

					// Every mull read here goes into hmulls, vertical ones included.
					hmulls.Add(m);
				}
			}

			// Runs only after every mull is loaded, so all replacements are already in hmulls.
			ReplaceTemporaryMulls();

			// Swaps each X-offset reference for the set with the same ID in windowSets. A
			// reference with no match is left unchanged.
			foreach (AWindowset aws in windowSets)
			{
				if (aws.XOffSetRef != null)
				{
					foreach (AWindowset aws2 in windowSets)
					{
						if (aws.XOffSetRef.ID == aws2.ID)
						{
							aws.XOffSetRef = aws2;
							break;
						}
					}
				}
			}

			// In a measured configuration, mulls are regenerated from window set geometry and all
			// loaded mulls are replaced.
			if (bConfigUseMeasuredConfiguration)
			{
				MullList VSegments = MullCreationHelper.GenerateVMullSegments(windowSets);
				MullList HSegments = MullCreationHelper.GenerateHMullSegments(windowSets);
				ReplaceAllMulls(VSegments, HSegments);
			}

			// Runs only when mulls were not regenerated, since the regeneration path builds its
			// own links.
			if (!bConfigUseMeasuredConfiguration)
			{
				//3912 fix the mull to window references much earlier, the configurator will use them now
				ResetMullToWindowReferences();
			}

			if (bConfigValueClassic)
			{
				// Collects errors from one grille call at a time. It is cleared between the two
				// calls so the first call's errors are not added twice.
				PKConversionErrorList tempErrors = new PKConversionErrorList();
				if (bUsePreExistingCommonGrilles)
				{
					// The horizontal number goes to the app step and the vertical one to the
					// pattern step, in that order.
					ApplyCommonGrilleApp(xmlNode, iHorzCommGrNumApp, bConfigValueClassic, iCultureInfo, oPrefs, ref tempErrors, CheckPKUpdate);
					newConversionErrors.AddRange(tempErrors);
					tempErrors.Clear();
					ApplyCommonGrillePattern(xmlNode, iVertCommGrNumApp, bConfigValueClassic, iCultureInfo, oPrefs, ref tempErrors, CheckPKUpdate);
					newConversionErrors.AddRange(tempErrors);
				}
				//must occur here to assign sections to the grilleengine before the mullwindow groups finish loading
				DrawMe();
				foreach (AWindowset aws in windowSets)
				{
					foreach (AWindow w in aws.Windows)
					{
						// First grille data pass, after DrawMe has laid out the sections.
						w.LoadGrilleData(false, false);
					}
				}

				// Grilles are applied and truncations loaded between the two LoadGrilleData
				// passes, so the second pass sees the applied grilles.
				GrilleEngine.ApplyGrilles();
				LoadGrillesTruncations(true);

				//must occur here to assign sections to the grilleengine before the mullwindow groups finish loading
				foreach (AWindowset aws in windowSets)
				{
					foreach (AWindow w in aws.Windows)
					{
						// Second pass over the same windows, now with grilles and truncations in
						// place.
						w.LoadGrilleData(false, false);
					}
				}

				//must occur here to assign sections to the grilleengine before the mullwindow groups finish loading
				foreach (AWindowset aws in windowSets)
				{
					foreach (AWindow w in aws.Windows)
					{
						// Layout is applied only to windows that have a grille pattern.
						if (w.Grillepattern != null)
						{
							w.Grillepattern.ApplyLayout();
						}
					}
				}
			}

			// Builds mullwindowgroup; the stored groupings below are matched to it by position
			// only.
			CalcMullWindowGroups(true);

			xnTempNode = xmlNode.SelectSingleNode("windowgroupings");
			if (xnTempNode != null)
			{
				int currentMullWindowGroup = 0;
				foreach (System.Xml.XmlNode xnMullWindowGroup in xnTempNode.ChildNodes)
				{
					// XML groupings beyond the computed count are ignored. For example, three
					// stored groupings and two computed groups leave the third unused.
					if (mullwindowgroup.Count > currentMullWindowGroup)
					{
						AMullWindowGroup amwg = mullwindowgroup[currentMullWindowGroup];
						System.Guid id;

						ConfigValue = xnMullWindowGroup.SelectSingleNode("additionallines");
						if (ConfigValue != null)
						{
							foreach (System.Xml.XmlNode xnAdditionalLine in ConfigValue.ChildNodes)
							{
								// A duplicate keeps the number of additional lines but gets new
								// IDs for them.
								if (NewLineItemIDs)
								{
									amwg.CommonDLL.AdditionalLinesIDs.Add(System.Guid.NewGuid());
								}
								else
								{
									amwg.CommonDLL.AdditionalLinesIDs.Add(new System.Guid(xnAdditionalLine.Attributes[0].Value));
								}
							}
						}

						if (NewLineItemIDs)
						{
							// used for duplicating a quote line item (not order)
							amwg.ID = System.Guid.NewGuid();
						}
						else
						{
							ConfigValue = xnMullWindowGroup.SelectSingleNode("id");
							// A grouping without an id gets a new GUID even when IDs are being
							// kept.
							if (ConfigValue != null) { id = new System.Guid(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value)); }
							else { id = System.Guid.NewGuid(); }
							amwg.ID = id;
						}

						ConfigValue = xnMullWindowGroup.SelectSingleNode("shortdescription");
						if (ConfigValue != null){amwg.CommonDLL.ShortDescription = GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value);}

						ConfigValue = xnMullWindowGroup.SelectSingleNode("customprocess");
						if (ConfigValue != null) { amwg.CommonDLL.CustomProcess = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value)); }

						ConfigValue = xnMullWindowGroup.SelectSingleNode("userselectedcustomprocess");
						if (ConfigValue != null) { amwg.CommonDLL.UserSelectedCustomProcess = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value)); }

						ConfigValue = xnMullWindowGroup.SelectSingleNode("longdescription");
						if (ConfigValue != null){amwg.CommonDLL.LongDescription = GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value);}

						ConfigValue = xnMullWindowGroup.SelectSingleNode("productcode");
						if (ConfigValue != null){amwg.CommonDLL.ProductCode = GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value);}
						// Each mull window group shares the window group's discount, promotion and
						// warranty lists.
						amwg.CommonDLL.AvailableDiscountInfos = m_AvailableDiscounts;
						amwg.CommonDLL.AvailablePromotions = m_AvailablePromotions;
						amwg.CommonDLL.WarrantiesAvailable = m_lWarrantiesAvailable;

						// Question group errors go straight into newConversionErrors through the
						// passed list.
						WeltaRia.Window.LoadQuestionGroups(xnMullWindowGroup.SelectSingleNode("questiongroups"),
																   amwg.WrappingDLL.QuestionGroups,
																   amwg.WrappingDLL,
																   libraryobject,
																   newConversionErrors,
																   CheckPKUpdate,
																   oPrefs,
																   iCultureInfo);

						// Incremented before the children are read; amwg still points to the
						// current group.
						currentMullWindowGroup++;
						{
							System.Xml.XmlNode childNodes = xnMullWindowGroup.SelectSingleNode("Children");
							if (childNodes != null)
							{
								int xmlCurrentWindowGroup = 0;
								foreach (System.Xml.XmlNode childNode in childNodes.ChildNodes)
								{
									// Child groups are also matched by position, and extra XML
									// children are skipped.
									if (amwg.Children.Count > xmlCurrentWindowGroup)
									{
										if (NewLineItemIDs)
										{
											amwg.Children[xmlCurrentWindowGroup].ID = System.Guid.NewGuid();
										}
										else
										{
											// When IDs are kept, each child needs an "id" element
											// whose first attribute holds the GUID.
											amwg.Children[xmlCurrentWindowGroup].ID = new System.Guid(childNode.SelectSingleNode("id").Attributes[0].Value);
										}
										ConfigValue = childNode.SelectSingleNode("additionallines");
										if (ConfigValue != null)
										{
											foreach (System.Xml.XmlNode xnAdditionalLine in ConfigValue.ChildNodes)
											{
												if (NewLineItemIDs)
												{
													amwg.Children[xmlCurrentWindowGroup].CommonDLL.AdditionalLinesIDs.Add(System.Guid.NewGuid());
												}
												else
												{
													amwg.Children[xmlCurrentWindowGroup].CommonDLL.AdditionalLinesIDs.Add(new System.Guid(xnAdditionalLine.Attributes[0].Value));
												}
											}
										}
									}
									// Counts every XML child, matched or not, so positions stay
									// aligned.
									xmlCurrentWindowGroup++;
								}
							}
						}
					}
				}
			}

			// Grille steps are set up only when at least one window set was loaded.
			if (windowSets.Count > 0)
			{
				grilleengine.SetupSteps();
			}

			// Outside classic mode, grille data is loaded once per window with both flags on, in
			// place of the classic sequence above.
			if (!bConfigValueClassic)
			{
				foreach (AWindowset aws in windowSets)
				{
					foreach (AWindow w in aws.Windows)
					{
						w.LoadGrilleData(true, true);
					}
				}
			}

			// The group's own hook runs before the hook for each mull window group.
			AfterConfigurationLoaded();
			foreach (AMullWindowGroup amwg in GetMullWindowGroups(false))
			{
				MullWindowGroupAfterConfigurationLoaded(amwg);
			}

			ConfigValue = xmlNode.SelectSingleNode("growsize");
			// Like the tip-to-tip flags below, this is changed only when its element is present.
			if (ConfigValue != null) GrowSize = System.Convert.ToBoolean(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			// begin tip to tips
			System.Collections.ArrayList TTdim = new System.Collections.ArrayList();

			ConfigValue = xmlNode.SelectSingleNode("tiptotipvisible");
			// Each tip-to-tip flag uses bool.Parse, so stored values must be "True" or "False".
			if (ConfigValue != null) bTipToTipVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("tiptotiptype");
			// Stored as an integer and cast to TipToTipTypes.
			if (ConfigValue != null) eTipToTipType = (TipToTipTypes)(int.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value)));

			ConfigValue = xmlNode.SelectSingleNode("tiptotipmasonryvisible");
			if (ConfigValue != null) bTipToTipMasonryVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("tiptotipbrickmouldvisible");
			if (ConfigValue != null) bTipToTipBrickMouldVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("tiptotipsashvisible");
			if (ConfigValue != null) bTipToTipSashOpeningVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("tiptotipglassvisible");
			if (ConfigValue != null) bTipToTipGlassVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("tiptotipinsidejambvisible");
			if (ConfigValue != null) bTipToTipInsideJambVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("tiptotiprovisible");
			if (ConfigValue != null) bTipToTipROVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("TipToTipScreenVisible");
			if (ConfigValue != null) bTipToTipScreenVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("TipToTipGrilleVisible");
			if (ConfigValue != null) bTipToTipGrilleVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("TipToTipUpperSashOnlyVisible");
			if (ConfigValue != null) bTipToTipUpperSashOnlyVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("TipToTipLowerSashOnlyVisible");
			if (ConfigValue != null) bTipToTipLowerSashOnlyVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			ConfigValue = xmlNode.SelectSingleNode("TipToTipCallSizeVisible");
			if (ConfigValue != null) TipToTipCallSizeVisible = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

			// Stored dimensions update existing entries in m_oDimensions with a matching
			// DimensionID. Entries with no match change nothing.
			System.Xml.XmlNode Dimensions = xmlNode.SelectSingleNode("dimensions");
			if (Dimensions != null)
			{
				foreach (System.Xml.XmlNode childNode in Dimensions.ChildNodes)
				{
					System.Guid id;
					string Dimname;
					ConfigValue = childNode.SelectSingleNode("id");
					// The id element is required; a missing one fails before any match is tried.
					id = new System.Guid(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
					ConfigValue = childNode.SelectSingleNode("displayname");
					if (ConfigValue != null)
					{
						Dimname = GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value);
					}
					else
					{
						Dimname = "Unknown";
					}
					TTdim.Add(Dimname);
					foreach (WeltaRia.Dimension dim in m_oDimensions)
					{
						if (dim.DimensionID == id)
						{
							ConfigValue = childNode.SelectSingleNode("answeredby");
							if (ConfigValue != null)
							{
								dim.AnsweredBy = (AnsweredBy)System.Convert.ToInt32(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
							}

							ConfigValue = childNode.SelectSingleNode("currentanswerid");
							if (ConfigValue != null)
							{
								currentAnswerID = new System.Guid(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
							}
							else
							{
								currentAnswerID = System.Guid.Empty;
							}
							if (currentAnswerID != System.Guid.Empty)
							{

								ConfigValue = childNode.SelectSingleNode("answername");
								string tempAnswername;
								if (ConfigValue != null)
								{
									tempAnswername = GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value);
								}
								else
								{
									tempAnswername = "Unknown";
								}
								bool AnswerFound = false;
								// The answer collection is looked up by GUID, and a null result
								// means the stored answer no longer exists.
								if (dim.Answers[currentAnswerID] != null)
								{
									dim.CurrentAnswer = dim.Answers[currentAnswerID];
									AnswerFound = true;
								}

								if ((CheckPKUpdate) && (!AnswerFound))
								{
									// With the config flag on and no default answer, the error
									// says the question has no default. Otherwise it reports the
									// answer as removed.
									if (m_oParadigmPlusAppConfig.DisplayPKUpdateUnansweredErrors && !dim.HasDefaultAnswer())
									{
										PKConversionErrors err = new PKConversionErrors();
										err.ErrorMessage = System.String.Format(WeltaRia.WindowClassLibraryResources.Strings.NoDefaultAnswerForQuestion, Dimname);
										err.ObjectName = tempAnswername;
										err.PKConversionError = PKConversionErrorsType.QuestionAnswer;
										err.PKConversionErrorLevel = PKConversionErrorLevels.NoDefaultAnswer;
										newConversionErrors.Add(err);
									}
									else
									{
										PKConversionErrors err = new PKConversionErrors();
										err.ErrorMessage = System.String.Format(WeltaRia.WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, tempAnswername, Dimname);
										err.ObjectName = tempAnswername;
										err.PKConversionError = PKConversionErrorsType.QuestionAnswer;
										err.PKConversionErrorLevel = PKConversionErrorLevels.RemovedAnswer;
										newConversionErrors.Add(err);
									}
								}

							}

							ConfigValue = childNode.SelectSingleNode("locked");
							if (ConfigValue != null)
							{
								dim.Locked = System.Convert.ToBoolean(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
							}

							ConfigValue = childNode.SelectSingleNode("value");
							// value and visible are read without null checks, unlike the optional
							// elements around them.
							dim.Value = (float)System.Convert.ToDouble(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value), iCultureInfo);

							ConfigValue = childNode.SelectSingleNode("syncwhenstacking");
							if (ConfigValue != null)
							{
								dim.SyncWhenStacking = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
							}

							ConfigValue = childNode.SelectSingleNode("visible");
							dim.Visible = System.Convert.ToBoolean(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

							ConfigValue = childNode.SelectSingleNode("ShowAlternateUOM");
							if (ConfigValue != null)
							{
								dim.ShowAlternateUOM = System.Convert.ToBoolean(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
							}

							ConfigValue = childNode.SelectSingleNode("CompareValueTolerance");
							if (ConfigValue != null)
							{
								dim.CompareValueTolerance = (float)System.Convert.ToDouble(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value), iCultureInfo);
							}
							// Only the first dimension with a matching ID is updated.
							break;
						}
					}
				}
			}

			TTdim.Clear();

			// Tip-to-tip dimensions are built as clones of matching regular dimensions and
			// appended to m_oTipToTipDimensions. Existing entries are kept.
			Dimensions = xmlNode.SelectSingleNode("tiptotipdimensions");
			if (Dimensions != null)
			{
				foreach (System.Xml.XmlNode childNode in Dimensions.ChildNodes)
				{
					// Stays empty when no backendname element is stored, and the clone takes it as
					// its BackendName.
					string Dimname = "";
					System.Guid id;
					ConfigValue = childNode.SelectSingleNode("id");
					id = new System.Guid(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
					ConfigValue = childNode.SelectSingleNode("backendname");
					if (ConfigValue != null)
					{
						Dimname = GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value);
					}
					foreach (WeltaRia.Dimension dim in m_oDimensions)
					{
						if (dim.DimensionID == id)
						{
							// Cloning keeps the regular dimension unchanged while the copy gets
							// its own backend name, display name, answer and values.
							WeltaRia.Dimension d = (WeltaRia.Dimension)(dim.Clone());
							d.DimensionID = id;
							d.BackendName = Dimname;

							ConfigValue = childNode.SelectSingleNode("answeredby");
							if (ConfigValue != null)
							{
								d.AnsweredBy = (AnsweredBy)System.Convert.ToInt32(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
							}

							ConfigValue = childNode.SelectSingleNode("currentanswerid");
							if (ConfigValue != null)
							{
								currentAnswerID = new System.Guid(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
							}
							else
							{
								currentAnswerID = System.Guid.Empty;
							}

							ConfigValue = childNode.SelectSingleNode("displayname");
							if (ConfigValue != null)
							{
								d.DisplayName = GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value);
							}

							if (currentAnswerID != System.Guid.Empty)
							{

								ConfigValue = childNode.SelectSingleNode("answername");
								string tempAnswername;
								if (ConfigValue != null)
								{
									tempAnswername = GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value);
								}
								else
								{
									tempAnswername = "Unknown";
								}
								// A missing answer is reported only when the config flag,
								// CheckPKUpdate and the lack of a default answer all apply.
								// Otherwise the clone keeps its cloned answer.
								if (d.Answers[currentAnswerID] != null)
								{
									d.CurrentAnswer = d.Answers[currentAnswerID];
								}
								else if (m_oParadigmPlusAppConfig.DisplayPKUpdateUnansweredErrors && CheckPKUpdate && !d.HasDefaultAnswer())
								{
									PKConversionErrors err = new PKConversionErrors();
									err.ErrorMessage = System.String.Format(WeltaRia.WindowClassLibraryResources.Strings.NoDefaultAnswerForQuestion, d.BackendName);
									err.ObjectName = tempAnswername;
									err.PKConversionError = PKConversionErrorsType.QuestionAnswer;
									err.PKConversionErrorLevel = PKConversionErrorLevels.NoDefaultAnswer;
									newConversionErrors.Add(err);
								}

							}

							ConfigValue = childNode.SelectSingleNode("locked");
							if (ConfigValue != null)
							{
								d.Locked = System.Convert.ToBoolean(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
							}

							ConfigValue = childNode.SelectSingleNode("value");
							d.Value = (float)System.Convert.ToDouble(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value), iCultureInfo);

							ConfigValue = childNode.SelectSingleNode("syncwhenstacking");
							if (ConfigValue != null)
							{
								d.SyncWhenStacking = bool.Parse(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));
							}

							ConfigValue = childNode.SelectSingleNode("visible");
							d.Visible = System.Convert.ToBoolean(GetAttrValue(ConfigValue, (int)DBAttributeIndexer.Value));

							// Added only for stored entries that match a regular dimension.
							m_oTipToTipDimensions.Add(d);
							break;
						}
					}
				}
			}

			// Recomputed now that dimensions and tip-to-tip dimensions are loaded.
			CalcMullWindowGroups(true);

			// Two overloads are called on the same node: the first returns message text and the
			// second returns conversion errors.
			messageXML.Append(libraryobject.LoadWindowGroupPKSerialization(this, xmlNode));
			newConversionErrors.AddRange(libraryobject.LoadWindowGroupPKSerialization(this, new PKLoadSerializationParams(xmlNode, CheckPKUpdate, oPrefs)));

			// The PK version XML built from every collected error goes inside the messages element
			// when one is written.
			messageXML.Append(GeneratePKVersionXML(newConversionErrors));
			if (writeMessagesNode)
			{
				messageXML.Append("</messages>");
			}
			// Cleared only after every stage, including the library object's load, has finished.
			LoadingConfiguration = false;

			WindowClassLibTraceHelper.EndDebugTrace(this);

			// Empty when no stage produced text and writeMessagesNode is false.
			return messageXML.ToString();
		}

	}
}

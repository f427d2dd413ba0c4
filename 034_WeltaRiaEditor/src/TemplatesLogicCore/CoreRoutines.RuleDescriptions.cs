/*
 * Builds a readable English sentence that describes a rule. GenerateRuleDescription makes three
 * parts (target, action and conditions) in separate passes that switch on the rule type. It then
 * joins them in an order that depends on the type, strips leading spaces and capitalises the first
 * letter. The conditions come from GenerateRuleConditionDescription, which, for the rule and each
 * of its anded rules, places the pre-condition adjectives between "for" and "units" and the
 * mid-condition clauses after "units", then appends the constraint text from
 * GenerateQARuleConditionDescription. Display names for series, product types, shapes,
 * configurations and sub unit types are read from the Templates table through SqlRoutines. Any
 * exception in the main method is caught, and the rule's existing Description is returned behind
 * an error marker instead.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Windows.Forms;

using WeltaRiaEditor.TemplatesLogicCore;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRia;
using TenTec.Windows.iGridLib;
using Microsoft.Win32;

namespace WeltaRiaEditor.TemplatesLogicCore
{
	public partial class CoreRoutines
	{
		//Takes a rule and writes out a generic description of it
		public static string GenerateRuleDescription(WeltaRiaEditor.PKScriptGenerator.SimpleRule SourceRule)
		{
			string DescriptionToReturn = "";

			// The three parts are built independently and joined only in the finally block, so
			// each pass may leave its own part empty.
			string TargetDescription = "";
			string ActionDescription = "";
			string ConditionsDescription = "";
			string TempVar;

			// The catch block clears this flag, and the finally block reads it to choose between
			// assembling the sentence and returning the error-marked old description.
			bool NoErrorsOccurred = true;

			// Everything that can throw runs inside this try: the casts to the derived rule
			// classes, the name lookups and the database queries made by the condition helpers.
			// One bad rule then yields an error-marked description rather than an exception.
			try
			{
				// First pass: builds only the target part. Rule types not listed here, such as
				// SwitchPriceBook, leave TargetDescription empty.
				switch (SourceRule.RuleType)
				{
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.Pricing:
						WeltaRiaEditor.PKScriptGenerator.PricingRule CurrentPricingRule = (WeltaRiaEditor.PKScriptGenerator.PricingRule)SourceRule;
						
						// A price mod ID of zero or less means there is no target modifier. The
						// trailing comma is there because this phrase is followed by the action in
						// the default order, e.g. 'for the "Markup" pricing modifier, set its
						// value to 5 ...'.
						if (CurrentPricingRule.TargetPriceModID > 0)
						{
							TargetDescription += "for the \"" + CurrentPricingRule.TargetPriceMod.Name + "\" pricing modifier,";
						}
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.SelectionRule:
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.NoteRule:
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.GroupRule:
						// Describes the most specific part that is set: answer first, then
						// question, then group. Each narrowing clause is added only when the outer
						// one exists. E.g. answer "Red", question "Color" and an empty group give
						// '"Red" answer assigned to the "Color" question'. A group alone is
						// written only when both answer and question names are empty.
						if(SourceRule.Target != null)
						{
							if (SourceRule.Target.AnswerName.Length > 0)
							{
								TargetDescription += "\"" + SourceRule.Target.AnswerName + "\" answer";
								if (SourceRule.Target.QuestionName.Length > 0)
								{
									TargetDescription += " assigned to the \"" + SourceRule.Target.QuestionName + "\" question";
									if (SourceRule.Target.GroupName.Length > 0)
									{
										TargetDescription += " under the \"" + SourceRule.Target.GroupName + "\" group";
									}
								}
							}
							else if (SourceRule.Target.QuestionName.Length > 0)
							{
								TargetDescription += "\"" + SourceRule.Target.QuestionName + "\" question";
								if (SourceRule.Target.GroupName.Length > 0)
								{
									TargetDescription += " under the \"" + SourceRule.Target.GroupName + "\" group";
								}
							}
							else if (SourceRule.Target.GroupName.Length > 0)
							{
								TargetDescription += "questions under the \"" + SourceRule.Target.GroupName + "\" group";
							}
						}
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.ChangeDefaultSelectionRule:
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.ChangeDefaultNoteRule:
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.UniformAnswerChangeDefaultSelectionRule:
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.ChangeDefaultTextSelectionRule:
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.ChangeDefaultListSelectionRule:
						// For change-default rules the target phrase carries the whole "set the
						// default ..." wording. The question type decides whether AnswerValue is
						// matched against grille apps or grille patterns, or whether the answer
						// name is used.
						switch (SourceRule.Target.Type)
						{
							case WeltaRiaEditor.PKScriptGenerator.SimpleRuleQuestionTypes.List:
								string GrilleAppName = "";
								// This loop has no break, so if several apps share the same value
								// the last matching key wins. An unmatched value falls back to the
								// raw value behind the GAI prefix.
								foreach (KeyValuePair<string, string> ListEntry in GetGrilleApps())
								{
									if (ListEntry.Value == SourceRule.Target.AnswerValue)
									{
										GrilleAppName = ListEntry.Key;
									}
								}
								if (GrilleAppName.Length > 0)
								{
									TargetDescription += "set the default grille app to \"" + GrilleAppName + "\"";
								}
								else
								{
									TargetDescription += "set the default grille app to GAI" + SourceRule.Target.AnswerValue;
								}
								break;
							case WeltaRiaEditor.PKScriptGenerator.SimpleRuleQuestionTypes.Text:
								string GrillePatternName = "";
								// Same lookup as for apps, against the pattern list, with the GPI
								// prefix as the fallback.
								foreach (KeyValuePair<string, string> ListEntry in GetGrillePatterns())
								{
									if (ListEntry.Value == SourceRule.Target.AnswerValue)
									{
										GrillePatternName = ListEntry.Key;
									}
								}
								if (GrillePatternName.Length > 0)
								{
									TargetDescription += "set the default grille pattern to \"" + GrillePatternName + "\"";
								}
								else
								{
									TargetDescription += "set the default grille pattern to GPI" + SourceRule.Target.AnswerValue;
								}
								break;
							default:
								// The question name takes precedence over the group. The
								// default-answer clause is appended whichever of the two was used,
								// and on its own when both are empty.
								if (SourceRule.Target.QuestionName.Length > 0)
								{
									TargetDescription += "for the \"" + SourceRule.Target.QuestionName + "\" question";
									if (SourceRule.Target.GroupName != null && SourceRule.Target.GroupName.Length > 0)
									{
										TargetDescription += " under the \"" + SourceRule.Target.GroupName + "\" group";
									}

								}
								else if (SourceRule.Target.GroupName.Length > 0)
								{
									TargetDescription += "for all questions under the \"" + SourceRule.Target.GroupName + "\" group";
								}
								if (SourceRule.Target.AnswerName.Length > 0)
								{
									TargetDescription += " set the default answer to \"" + SourceRule.Target.AnswerName + "\"";
								}
								break;
						}
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.ActionRule:
						// Only rules without a custom action function get a target. The text here
						// is just the noun phrase, because the action verb is placed before it at
						// assembly. Question types other than List and Text add no target.
						if (SourceRule.CustomActionFunctionID == 0)
						{
							switch (SourceRule.Target.Type)
							{
								case WeltaRiaEditor.PKScriptGenerator.SimpleRuleQuestionTypes.List:
									string GrilleAppName = "";
									foreach (KeyValuePair<string, string> ListEntry in GetGrilleApps())
									{
										if (ListEntry.Value == SourceRule.Target.AnswerValue)
										{
											GrilleAppName = ListEntry.Key;
										}
									}
									// A named match wins. Otherwise "-1" means all grille apps,
									// and any other value is shown raw with the GAI prefix.
									if (GrilleAppName.Length > 0)
									{
										TargetDescription += "grille app \"" + GrilleAppName + "\"";
									}
									else if (SourceRule.Target.AnswerValue == "-1")
									{
										TargetDescription += "all grille apps";
									}
									else
									{
										TargetDescription += "grille app GAI" + SourceRule.Target.AnswerValue;
									}
									break;
								case WeltaRiaEditor.PKScriptGenerator.SimpleRuleQuestionTypes.Text:
									string GrillePatternName = "";
									foreach (KeyValuePair<string, string> ListEntry in GetGrillePatterns())
									{
										if (ListEntry.Value == SourceRule.Target.AnswerValue)
										{
											GrillePatternName = ListEntry.Key;
										}
									}
									// Patterns follow the same order: named match, then "-1" for
									// all patterns, then the raw value with the GPI prefix.
									if (GrillePatternName.Length > 0)
									{
										TargetDescription += "grille pattern \"" + GrillePatternName + "\"";
									}
									else if (SourceRule.Target.AnswerValue == "-1")
									{
										TargetDescription += "all grille patterns";
									}
									else
									{
										TargetDescription += "grille pattern GPI" + SourceRule.Target.AnswerValue;
									}
									break;



							}
						}
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.SetDrawingParameterValue:
						// If the object is not a SetParameterValueDrawingRule, this cast throws
						// and the catch turns the result into the error-marked description.
						TargetDescription += "for the " + ((WeltaRiaEditor.PKScriptGenerator.SetParameterValueDrawingRule)SourceRule).Parameter.Name + " parameter";
						break;
					// These two drawing rule types have no target phrase; their meaning is carried
					// entirely by the action part.
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.ProductTypeDrawingRule:
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.SwitchDrawingParametric:
						break;
				}

				// Second pass: builds the action part for the same rule type.
				switch (SourceRule.RuleType)
				{
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.Pricing:
						PricingRule CurrentPricingRule = (WeltaRiaEditor.PKScriptGenerator.PricingRule)SourceRule;
						// ActionDescription is still empty when this switch runs, so the cases
						// that assign and the cases that append give the same text. The value
						// verbs end in "to" or "by" so that the value phrase added below completes
						// them.
						switch (CurrentPricingRule.Action)
						{
							case SRActions.Set:
								ActionDescription += "set its value to";
								break;
							case SRActions.PlusEquals:
								ActionDescription += "increase its value by";
								break;
							case SRActions.MinusEquals:
								ActionDescription += "decrease its value by";
								break;
							case SRActions.TimesEquals:
								ActionDescription += "multiply its value by";
								break;
							case SRActions.DivideEquals:
								ActionDescription += "divide its value by";
								break;
							case SRActions.SetQuantity:
								ActionDescription = "set its quantity to";
								break;
							case SRActions.PlusQuantity:
								ActionDescription = "increase its quantity by";
								break;
							case SRActions.MinusQuantity:
								ActionDescription = "decrease its quantity by";
								break;
							case SRActions.TimesQuantity:
								ActionDescription = "multiply its quantity by";
								break;
							case SRActions.DivideQuantity:
								ActionDescription = "divide its quantity by";
								break;
							case SRActions.SetItemNumber:
								ActionDescription = "set its item number to";
								break;
							case SRActions.RunCustAction:
								ActionDescription = "run the custom logic found in the \"" + SourceRule.CustomActionFunction.Name + "\" function";
								break;
						}

						// Any value source, or a multiplier, selects the long form. One source
						// phrase is chosen in the order price mod, lookup, custom variable,
						// standard variable, custom function, followed by an optional multiplier
						// and adder. E.g. price mod "Base", multiplier 1.5 and adder 10 give ' the
						// value of the "Base" price mod times 1.5 plus 10'. With no source and no
						// multiplier, only a nonzero adder is written, e.g. ' 5'. With none of
						// these, the verb stands alone.
						if (CurrentPricingRule.MultiplierExists || CurrentPricingRule.ValuePriceModID > 0 || CurrentPricingRule.ValuePricingLookupID > 0 || CurrentPricingRule.ValuePricingVariableID > 0 || CurrentPricingRule.ValueStandardPricingVariable != PricingStandardVariables.NotSet || (((PricingRule)SourceRule).CustomValueFunction != null && ((PricingRule)SourceRule).CustomValueFunction.ID >= 0))
						{
							if (CurrentPricingRule.ValuePriceModID > 0)
							{
								ActionDescription += " the value of the \"" + CurrentPricingRule.ValuePriceMod.Name + "\" price mod";
							}
							else if (CurrentPricingRule.ValuePricingLookupID > 0)
							{
								ActionDescription += " the value returned from the \"" + CurrentPricingRule.ValuePricingLookup.Name + "\" table lookup";
							}
							else if (CurrentPricingRule.ValuePricingVariableID > 0)
							{
								ActionDescription += " the value of the \"" + CurrentPricingRule.ValuePricingVariable.Name + "\" custom variable";
							}
							else if (CurrentPricingRule.ValueStandardPricingVariable != PricingStandardVariables.NotSet)
							{
								ActionDescription += " the value of the \"" + CurrentPricingRule.ValueStandardPricingVariable.ToString() + "\" variable";
							}
							else if (((PricingRule)SourceRule).CustomValueFunction != null && ((PricingRule)SourceRule).CustomValueFunction.ID >= 0)
							{
								ActionDescription += " the value returned from the \"" + CurrentPricingRule.CustomValueFunction.Name + "\" custom function";
							}

							// This is written after whichever source phrase was chosen above. If
							// only the multiplier is set, it follows the verb directly.
							if (CurrentPricingRule.MultiplierExists)
							{
								ActionDescription += " times " + CurrentPricingRule.Multiplier.ToString();
							}
							if (CurrentPricingRule.Adder != 0)
							{
								ActionDescription += " plus " + CurrentPricingRule.Adder.ToString();
							}
						}
						else if (CurrentPricingRule.Adder != 0)
						{
							ActionDescription += " " + CurrentPricingRule.Adder.ToString();
						}
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.SwitchPriceBook:
						string BookName = "";
						// The loop stops at the first book whose ID matches. An ID that matches no
						// book is shown as the number itself.
						foreach (KeyValuePair<string, int> ListEntry in GetPricingBooks())
						{
							if (ListEntry.Value == ((PricingRule)SourceRule).TargetPriceBookID)
							{
								BookName = ListEntry.Key;
								break;
							}
						}
						if (BookName.Length > 0)
						{
							ActionDescription += "switch the price book to \"" + BookName + "\"";
						}
						else
						{
							ActionDescription += "switch the price book to price book ID " + ((PricingRule)SourceRule).TargetPriceBookID;
						}
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.SelectionRule:
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.NoteRule:
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.GroupRule:
						// These verbs end in "the" because a target phrase such as '"Red" answer
						// ...' follows them at assembly. A custom action function that is null is
						// shown as *DELETED* rather than being dereferenced.
						switch (SourceRule.Action)
						{
							case WeltaRiaEditor.PKScriptGenerator.SRActions.Show:
								ActionDescription += "show the";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.Hide:
								ActionDescription += "hide the";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.Enable:
								ActionDescription += "unlock the";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.Disable:
								ActionDescription += "lock the";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.ShowAndEnable:
								ActionDescription += "show and unlock the";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.ShowAndDisable:
								ActionDescription += "show and lock the";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.RunCustAction:
								ActionDescription += "Run the custom logic found in the \"";
								if (SourceRule.CustomActionFunction == null)
								{
									ActionDescription += "*DELETED*";
								}
								else
								{
									ActionDescription += SourceRule.CustomActionFunction.Name;
								}
								ActionDescription += "\" function";
								break;
						}
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.ActionRule:
						// Same verbs as above but without "the", since action-rule targets such as
						// "grille app ..." or "all grille patterns" read without an article.
						switch (SourceRule.Action)
						{
							case WeltaRiaEditor.PKScriptGenerator.SRActions.Show:
								ActionDescription += "show";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.Hide:
								ActionDescription += "hide";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.Enable:
								ActionDescription += "unlock";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.Disable:
								ActionDescription += "lock";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.ShowAndEnable:
								ActionDescription += "show and unlock";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.ShowAndDisable:
								ActionDescription += "show and lock";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.RunCustAction:
								ActionDescription += "Run the custom logic found in the \"";
								if (SourceRule.CustomActionFunction == null)
								{
									ActionDescription += "*DELETED*";
								}
								else
								{
									ActionDescription += SourceRule.CustomActionFunction.Name;
								}
								ActionDescription += "\" function";
								break;
						}
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.ProductTypeDrawingRule:
						// A product type, when set, takes precedence over a shape. A type or shape
						// not found in the lookup list is shown by its enum name.
						if (SourceRule.TargetProductType != ProductTypes.NotSpecified)
						{
							string TargetProductName = "";
							foreach (KeyValuePair<string, ProductTypes> ListEntry in GetProductTypes(true))
							{
								if (ListEntry.Value == SourceRule.TargetProductType)
								{
									TargetProductName = ListEntry.Key;
									break;
								}
							}
							if (TargetProductName.Length > 0)
							{
								ActionDescription += "change the product type to " + TargetProductName;
							}
							else
							{
								ActionDescription += "change the product type to " + SourceRule.TargetProductType.ToString();
							}
						}
						else if (SourceRule.TargetShape != WindowTypes.NotSet)
						{
							string TargetShapeName = "";
							foreach (KeyValuePair<string, WindowTypes> ListEntry in GetShapes(true))
							{
								if (ListEntry.Value == SourceRule.TargetShape)
								{
									TargetShapeName = ListEntry.Key;
									break;
								}
							}
							if (TargetShapeName.Length > 0)
							{
								ActionDescription += "change the shape to " + TargetShapeName;
							}
							else
							{
								ActionDescription += "change the shape to " + SourceRule.TargetShape.ToString();
							}
						}
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.SwitchDrawingParametric:
						WeltaRiaEditor.PKScriptGenerator.SetParametricDrawingRule SetParametricRule = (WeltaRiaEditor.PKScriptGenerator.SetParametricDrawingRule)SourceRule;
						ActionDescription += "use the \"" + SetParametricRule.Parametric.Name + "\" drawing parametric";
						break;
					case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.SetDrawingParameterValue:
						WeltaRiaEditor.PKScriptGenerator.SetParameterValueDrawingRule SetParameterValueRule = (WeltaRiaEditor.PKScriptGenerator.SetParameterValueDrawingRule)SourceRule;
						// Only Set, PlusEquals and TimesEquals have wording here. The value is
						// then written in the form that matches the parameter's value type:
						// FloatValue for numeric parameters, StringValue for text parameters.
						switch (SetParameterValueRule.Action)
						{
							case WeltaRiaEditor.PKScriptGenerator.SRActions.Set:
								ActionDescription += "set its value to";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.PlusEquals:
								ActionDescription += "increase its value by";
								break;
							case WeltaRiaEditor.PKScriptGenerator.SRActions.TimesEquals:
								ActionDescription += "multiply its value by";
								break;
						}
						switch (SetParameterValueRule.Parameter.ValueType)
						{
							case ParametricParameterValueTypes.NumericValue:
								ActionDescription += " " + SetParameterValueRule.FloatValue.ToString();
								break;
							case ParametricParameterValueTypes.StringValue:
								ActionDescription += " " + SetParameterValueRule.StringValue;
								break;
						}
						break;
				}


				// The conditions of each or-rule come first, each followed by " or ", and the
				// rule's own conditions close the list, e.g. "for round units or for all units".
				if (SourceRule.OrRules != null)
				{
					foreach (SimpleRule OrRule in SourceRule.OrRules)
					{
						ConditionsDescription += GenerateRuleConditionDescription(OrRule);
						ConditionsDescription += " or ";
					}
				}
				ConditionsDescription += GenerateRuleConditionDescription(SourceRule);
			}
			catch
			{
				// Any exception from either pass or from the condition helpers lands here,
				// including a Templates query that returns no row.
				NoErrorsOccurred = false;
			}
			finally
			{
				if (NoErrorsOccurred)
				{
                    // Rule types whose action starts with a verb ("show the", "lock") are written
                    // action first, then target, then conditions. All other types put the target
                    // first, as in 'For the "Markup" pricing modifier, set its value to 5 for all
                    // units.'
                    switch (SourceRule.RuleType)
                    {
                        case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.SelectionRule:
                        case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.NoteRule:
                        case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.GroupRule:
                        case WeltaRiaEditor.PKScriptGenerator.SimpleRuleTypes.ActionRule:
                            // E.g. 'show the' + '"Red" answer assigned to the "Color" question' +
                            // 'for all units' gives 'Show the "Red" answer assigned to the "Color"
                            // question for all units.' after capitalising. An empty target is
                            // skipped so that no double space appears.
                            DescriptionToReturn = ActionDescription + " ";
                            if (!string.IsNullOrEmpty(TargetDescription))
                            {
                                DescriptionToReturn += TargetDescription + " ";
                            }
                            DescriptionToReturn += ConditionsDescription + ".";
                            break;
                        default:
                            // The parts are joined unconditionally, so an empty target leaves a
                            // leading space, which the loop below removes.
                            DescriptionToReturn = TargetDescription + " " + ActionDescription + " " + ConditionsDescription + ".";
                            break;
                    }
                    // The string always ends with ".", so this loop stops before it can empty the
                    // string, and the capitalisation below always has a first character.
                    while (DescriptionToReturn.Substring(0, 1) == " ")
                    {
                        DescriptionToReturn = DescriptionToReturn.Remove(0, 1);
                    }
                    // Only the first character is capitalised; the rest keeps the casing of the
                    // names and phrases used.
                    TempVar = DescriptionToReturn.Substring(0, 1).ToUpper();
                    DescriptionToReturn = DescriptionToReturn.Remove(0, 1);
                    DescriptionToReturn = DescriptionToReturn.Insert(0, TempVar);
				}
				else
				{
					// Keeps the rule's previous description with exactly one error marker. Markers
					// stacked by earlier failed attempts are all removed before one is added back,
					// so repeated failures do not lengthen the text.
					TempVar = SourceRule.Description;

					while (TempVar.Contains("**ERROR OCCURRED WHILE GENERATING DESCRIPTION** - "))
					{
						TempVar = TempVar.Replace("**ERROR OCCURRED WHILE GENERATING DESCRIPTION** - ", "");
					}

					DescriptionToReturn = "**ERROR OCCURRED WHILE GENERATING DESCRIPTION** - " + TempVar;
				}
			}

			return DescriptionToReturn;
		}

		/// <summary>
		/// Produces the adjectives that sit between "for" and "units": series, product type, shape
		/// and shape group. Each is written as " name, " or " non-name, " depending on whether its
		/// condition is NotEqual. Every piece starts with a space, which is why the caller adds
		/// only a comma between parts.
		/// </summary>
		private static string GenerateRulePreConditionDescription(WeltaRiaEditor.PKScriptGenerator.SimpleRule SourceRule)
		{
			string ToReturn = "";
			string ConstructedDescription;

			if (SourceRule.SeriesID != 0)
			{
				// The series display name is read from Templates by ID and template type and,
				// unlike the other pieces, keeps its case. The query reads Rows[0] directly, so an
				// ID with no matching row throws, and GenerateRuleDescription's catch then
				// produces the error description.
				ConstructedDescription = (SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT DisplayName FROM Templates WHERE ID = " + SourceRule.SeriesID + " AND Type = " + Convert.ToInt32(TemplateTypes.Series))).Tables[0].Rows[0]["DisplayName"].ToString();
				if (SourceRule.ConditionTypes.SeriesCondition == ConditionTypes.NotEqual)
				{
					ToReturn += " non-" + ConstructedDescription + ", ";
				}
				else
				{
					ToReturn += " " + ConstructedDescription + ", ";
				}
			}

			// Product type and shape use their enum's integer value as the Templates ID, and their
			// names are lowercased.
			if (SourceRule.ProductType != ProductTypes.NotSpecified)
			{
				ConstructedDescription = (SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32(SourceRule.ProductType) + " AND Type = " + Convert.ToInt32(TemplateTypes.ProductType))).Tables[0].Rows[0]["DisplayName"].ToString();
				if (SourceRule.ConditionTypes.ProductTypeCondition == ConditionTypes.NotEqual)
				{
					ToReturn += " non-" + ConstructedDescription.ToLower() + ", ";
				}
				else
				{
					ToReturn += " " + ConstructedDescription.ToLower() + ", ";
				}
			}

			if (SourceRule.Shape != WindowTypes.NotSet)
			{
				ConstructedDescription = (SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32(SourceRule.Shape) + " AND Type = " + Convert.ToInt32(TemplateTypes.Shape))).Tables[0].Rows[0]["DisplayName"].ToString();
				if (SourceRule.ConditionTypes.ShapeCondition == ConditionTypes.NotEqual)
				{
					ToReturn += " non-" + ConstructedDescription.ToLower() + ", ";
				}
				else
				{
					ToReturn += " " + ConstructedDescription.ToLower() + ", ";
				}
			}

			if(SourceRule.ShapeGroup != ShapeGroups.NotSpecified)
			{
				string ShapeGroupDescription;
				// Shape group names are the enum name lowercased, except PolygonNotRectangle,
				// which has its own wording.
				if(SourceRule.ShapeGroup == ShapeGroups.PolygonNotRectangle)
				{
					ShapeGroupDescription = "non-rectangle polygon";
				}
				else
				{
					ShapeGroupDescription = SourceRule.ShapeGroup.ToString().ToLower();
				}
				if (SourceRule.ConditionTypes.ShapeGroupCondition == ConditionTypes.NotEqual)
				{
					ToReturn += " non-" + ShapeGroupDescription + ", ";
				}
				else
				{
					ToReturn += " " + ShapeGroupDescription + ", ";
				}
			}
			// Cuts at the last comma to drop the trailing ", " of the final piece. E.g. series
			// "Alpha" plus a NotEqual shape "Round" give " Alpha,  non-round, ", which becomes "
			// Alpha,  non-round". An empty result skips the cut.
			if (ToReturn.Length > 4)
			{
				ToReturn = ToReturn.Substring(0, ToReturn.LastIndexOf(","));
			}
			return ToReturn;
		}

		/// <summary>
		/// Produces the clauses written after "units": base product type, configuration, sub unit
		/// type, sub unit name, custom condition, custom sizing and window location. Each starts
		/// with a space and is appended in this fixed order with no separator between clauses.
		/// </summary>
		private static string GenerateRuleMidConditionDescription(WeltaRiaEditor.PKScriptGenerator.SimpleRule SourceRule)
		{
			string ToReturn = "";
			string ConstructedDescription = "";

			if (SourceRule.BaseProductType != ProductTypes.NotSpecified)
			{
				ConstructedDescription = (SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32(SourceRule.BaseProductType) + " AND Type = " + Convert.ToInt32(TemplateTypes.ProductType))).Tables[0].Rows[0]["DisplayName"].ToString();
				if (SourceRule.ConditionTypes.BaseProductTypeCondition == ConditionTypes.NotEqual)
				{
					ToReturn += " where the base product type is not " + ConstructedDescription.ToLower();
				}
				else
				{
					ToReturn += " with base product type of " + ConstructedDescription.ToLower();
				}
			}

			if (SourceRule.ProductConfiguration != ProductConfigurations.None)
			{
				// The standard configuration is worded directly; any other configuration is looked
				// up in Templates by its enum value.
				if (SourceRule.ProductConfiguration == ProductConfigurations.Standard)
				{
					if (SourceRule.ConditionTypes.ProductConfigurationCondition == ConditionTypes.NotEqual)
					{
						ToReturn += " not in a standard configuration";
					}
					else
					{
						ToReturn += " in a standard configuration";
					}
				}
				else
				{
					ConstructedDescription = (SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32(SourceRule.ProductConfiguration) + " AND Type = " + Convert.ToInt32(TemplateTypes.ProductConfiguration))).Tables[0].Rows[0]["DisplayName"].ToString();
					if (SourceRule.ConditionTypes.ProductConfigurationCondition == ConditionTypes.NotEqual)
					{
						ToReturn += " not in a " + ConstructedDescription.ToLower() + " configuration";
					}
					else
					{
						ToReturn += " in a " + ConstructedDescription.ToLower() + " configuration";
					}
				}
			}

			// Here -1 is the not-set value for SubUnitType, whereas the other fields use named
			// NotSpecified or None members.
			if (SourceRule.SubUnitType != (SubUnitTypes)(-1))
			{
				ConstructedDescription = (SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32(SourceRule.SubUnitType) + " AND Type = " + Convert.ToInt32(TemplateTypes.SubUnitType))).Tables[0].Rows[0]["DisplayName"].ToString();
				if (SourceRule.ConditionTypes.SubUnitTypeCondition == ConditionTypes.NotEqual)
				{
					ToReturn += " where sub unit type is not " + ConstructedDescription.ToLower();
				}
				else
				{
					ToReturn += " where sub unit type is " + ConstructedDescription.ToLower();
				}
			}

			// Any non-null sub unit name counts as a condition, including an empty string, and is
			// written exactly as given.
			if(SourceRule.SubUnitName != null)
			{
				if (SourceRule.ConditionTypes.SubUnitNameCondition == ConditionTypes.NotEqual)
				{
					ToReturn += " where sub unit name is not " + SourceRule.SubUnitName;
				}
				else
				{
					ToReturn += " where sub unit name is " + SourceRule.SubUnitName;
				}
			}

			if (SourceRule.CustomConditionFunction != null)
			{
				if (SourceRule.ConditionTypes.CustomConditionCondition == ConditionTypes.NotEqual)
				{
					ToReturn += " where the custom condition " + SourceRule.CustomConditionFunction.Name + " is not met";
				}
				else
				{
					ToReturn += " where the custom condition " + SourceRule.CustomConditionFunction.Name + " is met";
				}
			}

			// NotSpecified writes nothing, whereas None writes an explicit "not custom" clause.
			if (SourceRule.CustomSizing != CustomSizings.NotSpecified)
			{
				switch (SourceRule.CustomSizing)
				{
					case CustomSizings.None:
						ToReturn += " where the size of the unit is not custom";
						break;
					case CustomSizings.CustomWidth:
						ToReturn += " where the width of the unit is custom";
						break;
					case CustomSizings.CustomHeight:
						ToReturn += " where the height of the unit is custom";
						break;
					case CustomSizings.CustomBoth:
						ToReturn += " where both the width and height of the unit is custom";
						break;
				}
			}

			if(SourceRule.WindowLocation != StandardWindowLocations.NotSpecified)
			{
				// Each listed location maps to a fixed phrase; any other value adds nothing.
				switch (SourceRule.WindowLocation)
				{
					case StandardWindowLocations.Standard:
						ToReturn += " where there is only one window in the configuration";
						break;
					case StandardWindowLocations.LeftFlank:
						ToReturn += " where the unit is the left most";
						break;
					case StandardWindowLocations.RightFlank:
						ToReturn += " where the unit is the right most";
						break;
					case StandardWindowLocations.LeftCenter:
						ToReturn += " where the unit is left of the center but not left most";
						break;
					case StandardWindowLocations.RightCenter:
						ToReturn += " where the unit is right of the center but not right most";
						break;
					case StandardWindowLocations.Center:
						ToReturn += " where the unit is the center unit";
						break;
				}
			}

			return ToReturn;
		}

		/// <summary>
		/// Builds the condition text for one rule in this order: "for", the pre-condition
		/// adjectives of every anded rule and then of the rule itself, "units", their mid-condition
		/// clauses, and finally the constraint text.
		/// </summary>
		private static string GenerateRuleConditionDescription(WeltaRiaEditor.PKScriptGenerator.SimpleRule SourceRule)
		{
			string ToReturn = "";
			string Unit = "";
			string MidConditions = "";

			// RequireAnswer rules skip the units part entirely and are described only by the
			// constraint text.
			if (SourceRule.Action != SRActions.RequireAnswer)
			{
				// Unit starts as the three-character "for", so the check Unit.Length > 3 below
				// means an adjective is already present and a comma must come before the next one.
				Unit = "for";
				if (SourceRule.AndedRules != null)
				{
					foreach (WeltaRiaEditor.PKScriptGenerator.SimpleRule AndedRule in SourceRule.AndedRules)
					{
						string PreConditionString = GenerateRulePreConditionDescription(AndedRule);
						// E.g. an anded rule giving " Alpha" and the rule itself giving " round"
						// build "for Alpha" and then "for Alpha, round units".
						if (PreConditionString.Length > 0 && Unit.Length > 3)
						{
							Unit += ",";
						}
						Unit += PreConditionString;

						string MidConditionString = GenerateRuleMidConditionDescription(AndedRule);
						// Mid clauses from different rules are joined with a bare comma, because
						// each clause already starts with its own space.
						if (MidConditionString.Length > 0 && MidConditions.Length > 0)
						{
							MidConditions += ",";
						}
						MidConditions += MidConditionString;
						
					}
				}

				{
					string PreConditionString = GenerateRulePreConditionDescription(SourceRule);
					if (PreConditionString.Length > 0 && Unit.Length > 3)
					{
						Unit += ",";
					}
					// " units" is added even when no adjective was found, which gives "for units".
					Unit += PreConditionString + " units";

					string MidConditionString = GenerateRuleMidConditionDescription(SourceRule);
					if (MidConditionString.Length > 0 && MidConditions.Length > 0)
					{
						MidConditions += ",";
					}
					MidConditions += MidConditionString;

					ToReturn += Unit + MidConditions;
				}
			}

			// The constraint text is appended after the units part; for RequireAnswer rules it is
			// the whole result.
			string ConstraintsConditions = GenerateQARuleConditionDescription(SourceRule, true);
			
			ToReturn += ConstraintsConditions;

			// The bare "for units" remains only when no adjectives, mid clauses or constraints
			// were added, and it is reworded as "for all units".
			if (ToReturn == "for units")
			{
				ToReturn = "for all units";
			}

			return ToReturn;
		}
	}
}

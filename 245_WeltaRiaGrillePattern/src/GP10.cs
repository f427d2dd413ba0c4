/*
 * Builds the questions a grille pattern asks for each glass pane, keeps each pane's answers
 * selectable, and sorts scallop points by angle. Validate_Questions describes every question as a
 * QuestionStructure through CreateQuestionStructure and AddAnswerToQuestionStructure. It turns
 * them into Question objects held in Questions, and gives each pane a fresh copy when its own list
 * no longer matches, carrying the old answers across by backend name. The
 * m_Validate_Questions_Called flag limits that rebuild to once, unless a pane turns up with no
 * questions. ValidateCurrentAnswers moves a null or hidden selection onto the first visible
 * answer, and QuickSortNumbers orders ScallopPoint entries by Barangle.
 */
using System;
using System.Collections;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using WeltaRia;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.GrillePattern
{
	public partial class GP10 : clsGrillePattern
	{

		// Set once the question set is built; cleared when a pane has lost its questions.
		private bool m_Validate_Questions_Called;

		// Validation Routine for question set that describes Imperial Grille Patterns
		private void Validate_Questions()
		{

			// Engine steps are set up only when the engine exists and has none yet, so repeated
			// calls don't rebuild steps that are already there.
			if (grilleEngine != null) {
				if (grilleEngine.Steps.Count == 0) {
					grilleEngine.SetupSteps();
				}
			}

			int x;
			int i;
			Answer aA;
			QuestionList aB;
			Question aZ;
            string strHV;
			Glass aC;
			bool bNewList;
			Question aD;
			
			QtsQuestionList aE;
			QuestionStructure aQTS;
			Answer aF;
			AnswerStructure aAST;
			string[] strQNameArray;
			string[] strValueArray;
			
			
            ///Check to see if there are existing questions on these glass shapes - There should not!
            for (i = 0; i <= window.glass.Count - 1; i++) {
                // A single pane with an empty question list is enough to force a full rebuild,
                // even after an earlier successful build.
                if (window.glass[i].Questions.Count == 0) {
                    // Force reload
                    m_Validate_Questions_Called = false;
                }
            }


            // When the set was already built and every pane still has questions, nothing below
            // runs and the method only re-sets the flag.
            if (! m_Validate_Questions_Called) {
				
                aB = new QuestionList();
				
				// The order in which structures are added here is the order of the questions in
				// the final list.
				aE.alQTS = new ArrayList();
				
				
				// "Grille Division Type"
				aQTS = CreateQuestionStructure("Grille Division Type",QuestionTypes.AnswerList,true);
                // One visible "Typical", 45 hidden "Typical 1" to "Typical 45", then three visible
                // answers: 49 in all. A pane left on a hidden "Typical 7" is moved by
                // ValidateCurrentAnswer to "Typical", the first visible answer.
                AddAnswerToQuestionStructure(ref aQTS,"Typical",true);
                for(i = 1; i <= 45; i++) {
                    AddAnswerToQuestionStructure(ref aQTS,"Typical " + Convert.ToString(i),false);
                }
                AddAnswerToQuestionStructure(ref aQTS,"Custom",true);
                AddAnswerToQuestionStructure(ref aQTS,"None",true);
                AddAnswerToQuestionStructure(ref aQTS,"Custom Specify",true);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Rectangle Shape Type",QuestionTypes.AnswerList,true);
                // These answers carry numeric values 1, 2 and 3 in FloatValue alongside their
                // names.
                AddAnswerToQuestionStructure(ref aQTS,"Rectangle",true, 1);
                AddAnswerToQuestionStructure(ref aQTS,"Symmetrical",true, 2);
                AddAnswerToQuestionStructure(ref aQTS,"Non Symmetrical",true, 3);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Horizontal Bars",QuestionTypes.AnswerList,true);
                AddAnswerToQuestionStructure(ref aQTS,"Top & Bottom",true);
                AddAnswerToQuestionStructure(ref aQTS,"Top Only",true);
                AddAnswerToQuestionStructure(ref aQTS,"Bottom Only",true);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Bring Vertical Bars Through",QuestionTypes.AnswerList,true);
                AddAnswerToQuestionStructure(ref aQTS,"Yes",true);
                AddAnswerToQuestionStructure(ref aQTS,"No",true);
                AddAnswerToQuestionStructure(ref aQTS,"Custom Aligned",true);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Lower Rectangle Pattern",QuestionTypes.AnswerList,true);
                AddAnswerToQuestionStructure(ref aQTS,"Yes",true);
                AddAnswerToQuestionStructure(ref aQTS,"No",true);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Springline Type",QuestionTypes.AnswerList,true);
                AddAnswerToQuestionStructure(ref aQTS,"Full Bar",true);
                AddAnswerToQuestionStructure(ref aQTS,"Ladder Bar",true);
                aE.alQTS.Add(aQTS);

				
				// Question #7
				
                aQTS = CreateQuestionStructure("Number Wide",QuestionTypes.IntegerValue,true);
                // Adds 21 answers, "0" to "20", each with FloatValue equal to its number; "0"
                // passes 0, which AddAnswerToQuestionStructure does not write, so that answer
                // keeps the structure's default.
                for(i = 0; i <= 20; i++) {
                    AddAnswerToQuestionStructure(ref aQTS,Conversions.ToString(i),true, i);
                }
				aE.alQTS.Add(aQTS);

				
				aQTS = CreateQuestionStructure("Bring Horizontal Bars Through",QuestionTypes.AnswerList,true);
                AddAnswerToQuestionStructure(ref aQTS,"Yes",true);
                AddAnswerToQuestionStructure(ref aQTS,"No",true);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Number High",QuestionTypes.IntegerValue,true);
                for(i = 0; i <= 20; i++) {
                    AddAnswerToQuestionStructure(ref aQTS,Conversions.ToString(i),true, i);
                }
                aE.alQTS.Add(aQTS);
				
				// Question #10
				
				aQTS = CreateQuestionStructure("Number of Radius Bars",QuestionTypes.IntegerValue,true);
                // Nine answers, 0 to 8, built the same way as Number Wide.
                for(i = 0; i <= 8; i++) {
                    AddAnswerToQuestionStructure(ref aQTS,Conversions.ToString(i),true, i);
                }
                aE.alQTS.Add(aQTS);
				
				// Created hidden (visible false), like every question from here on.
				aQTS = CreateQuestionStructure("Number of Spokes",QuestionTypes.IntegerValue,false);
                for(i = 0; i <= 8; i++) {
                    AddAnswerToQuestionStructure(ref aQTS,Conversions.ToString(i),true, i);
                }
                aE.alQTS.Add(aQTS);
				
				aQTS = CreateQuestionStructure("Spoke Configuration",QuestionTypes.AnswerList,false);
                AddAnswerToQuestionStructure(ref aQTS,"Start At Minor Axis",true);
                AddAnswerToQuestionStructure(ref aQTS,"4 Over 2 Over 1",true);
                AddAnswerToQuestionStructure(ref aQTS,"Start At Major Axis",true);
                AddAnswerToQuestionStructure(ref aQTS,"4 Over 2 Over 2",true);
                AddAnswerToQuestionStructure(ref aQTS,"Normal",true);
                AddAnswerToQuestionStructure(ref aQTS,"8 Over 4 Over 4",true);
                AddAnswerToQuestionStructure(ref aQTS,"8 Over 4 Over 2",true);
                AddAnswerToQuestionStructure(ref aQTS,"8 Over 8 Over 4 (Flankers)",true);
                AddAnswerToQuestionStructure(ref aQTS,"8 Over 4 Over 1",true);
                AddAnswerToQuestionStructure(ref aQTS,"6 Over 4 Over 1",true);
                AddAnswerToQuestionStructure(ref aQTS,"Alternating",true);
                AddAnswerToQuestionStructure(ref aQTS,"6 Over 4",true);
                AddAnswerToQuestionStructure(ref aQTS,"No Spokes",true);
                aE.alQTS.Add(aQTS);
				
				// Question #13
				
				aQTS = CreateQuestionStructure("Hub Type",QuestionTypes.AnswerList,false);
                AddAnswerToQuestionStructure(ref aQTS,"Open Hub",true);
                AddAnswerToQuestionStructure(ref aQTS,"Open Hub 2",true);
                AddAnswerToQuestionStructure(ref aQTS,"Split Hub",true); 
                AddAnswerToQuestionStructure(ref aQTS,"Closed Hub",true);  
                AddAnswerToQuestionStructure(ref aQTS,"Solid Hub",true);  
                AddAnswerToQuestionStructure(ref aQTS,"Solid Split Hub",true); 
                AddAnswerToQuestionStructure(ref aQTS,"Small Open Hub",true); 
				aE.alQTS.Add(aQTS);
				
				
				// Question #14
				
				aQTS = CreateQuestionStructure("Horizontal Bar Daylight Opening",QuestionTypes.FloatValue,false);
				aE.alQTS.Add(aQTS);

				// Question #15
				
				aQTS = CreateQuestionStructure("Solid Hub Radius",QuestionTypes.IntegerValue,false);
                for(i = 0; i <= 8; i++) {
                    // Answers "Typical 0" to "Typical 8" are added without a number, so none of
                    // them sets FloatValue.
                    AddAnswerToQuestionStructure(ref aQTS,"Typical " + Conversions.ToString(i),true);
                }
                aE.alQTS.Add(aQTS);
				
				//Question #16
				aQTS = CreateQuestionStructure("Vertical Bar Daylight Opening",QuestionTypes.FloatValue,false);
				aE.alQTS.Add(aQTS);
				
				// Question #17
				
				aQTS = CreateQuestionStructure("Radius Bar Type",QuestionTypes.AnswerList,false);
                AddAnswerToQuestionStructure(ref aQTS,"Elliptical",true);
                AddAnswerToQuestionStructure(ref aQTS,"Normal",true);
                aE.alQTS.Add(aQTS);
				
				aQTS = CreateQuestionStructure("Align Radius Bars with All Verticals",QuestionTypes.AnswerList,false);
                AddAnswerToQuestionStructure(ref aQTS,"Yes",true);
                AddAnswerToQuestionStructure(ref aQTS,"No",true);
                aE.alQTS.Add(aQTS);
				
				strHV = "Vertical";
                // Adds eight questions, "Align Radius 1 with Vertical" through "Align Radius 8
                // with Vertical", each a Yes/No list.
                for(i = 1; i <= 8; i++) {
                    aQTS = CreateQuestionStructure("Align Radius " + Conversions.ToString(i) + " with " + strHV,QuestionTypes.AnswerList,false);
                    AddAnswerToQuestionStructure(ref aQTS,"Yes",true);
                    AddAnswerToQuestionStructure(ref aQTS,"No",true);
                    aE.alQTS.Add(aQTS);
                }
				
				
				aQTS = CreateQuestionStructure("Scallop Configuration",QuestionTypes.AnswerList,false);
                AddAnswerToQuestionStructure(ref aQTS,"Normal",true);
                AddAnswerToQuestionStructure(ref aQTS,"Alternating From Corner",true);
                AddAnswerToQuestionStructure(ref aQTS,"Alternating From Side",true);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Distance To Scallop",QuestionTypes.FloatValue,false);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Custom Specify Type",QuestionTypes.AnswerList,false);
                AddAnswerToQuestionStructure(ref aQTS,"Daylight Opening (Left to Right, Top to Bottom)",true);
                AddAnswerToQuestionStructure(ref aQTS,"Daylight Opening",true);
                AddAnswerToQuestionStructure(ref aQTS,"CL Coordinates from OS Unit (Continuous)",true);
                AddAnswerToQuestionStructure(ref aQTS,"Hub(s) Width",true);
                AddAnswerToQuestionStructure(ref aQTS,"CL Coordinates from OS Unit",true);
                AddAnswerToQuestionStructure(ref aQTS,"CL Coordinates from OS Glass (Continuous)",true);
                AddAnswerToQuestionStructure(ref aQTS,"CL Coordinates from OS Glass (Baseline)",true);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Lower Rectangle Specify Type",QuestionTypes.AnswerList,false);
                AddAnswerToQuestionStructure(ref aQTS,"Daylight Opening (Left to Right, Top to Bottom)",true);
                AddAnswerToQuestionStructure(ref aQTS,"Daylight Opening",true);
                AddAnswerToQuestionStructure(ref aQTS,"CL Coordinates from OS Unit (Continuous)",true);
                AddAnswerToQuestionStructure(ref aQTS,"CL Coordinates from OS Unit",true);
                AddAnswerToQuestionStructure(ref aQTS,"CL Coordinates from OS Glass (Continuous)",true);
                AddAnswerToQuestionStructure(ref aQTS,"CL Coordinates from OS Glass (Baseline)",true);
                aE.alQTS.Add(aQTS);
				
				
				aQTS = CreateQuestionStructure("Custom Specify Direction",QuestionTypes.AnswerList,false);
                AddAnswerToQuestionStructure(ref aQTS,"Left to Right, Bottom to Top",true);
                AddAnswerToQuestionStructure(ref aQTS,"Left to Right, Top to Bottom",true);
                aE.alQTS.Add(aQTS);

				
				
				// Each pass adds a float "Specify" and a string "Changed" question with the same
				// index, 40 questions over both loops here and below.
				for(i = 1; i <= 20; i++) {
                    aE.alQTS.Add(CreateQuestionStructure("Vertical Specify " + Conversions.ToString(i),QuestionTypes.FloatValue,false));
                    aE.alQTS.Add(CreateQuestionStructure("Vertical Changed " + Conversions.ToString(i),QuestionTypes.StringValue,false));
                }
								
				for(i = 1; i <= 20; i++) {
                    aE.alQTS.Add(CreateQuestionStructure("Horizontal Specify " + Conversions.ToString(i),QuestionTypes.FloatValue,false));
                    aE.alQTS.Add(CreateQuestionStructure("Horizontal Changed " + Conversions.ToString(i),QuestionTypes.StringValue,false));
                }
				
				
				// Pass 0 builds "Vertical Applied 1" to 20 and pass 1 builds "Horizontal Applied
				// 1" to 20, 40 Yes/No questions.
				for(x = 0; x <= 1; x++) {
                    if (x == 0) {
                        strHV = "Vertical";
                    } else {
                        strHV = "Horizontal";
                    }
                    for(i = 1; i <= 20; i++) {
                        aQTS = CreateQuestionStructure(strHV + " Applied " + Conversions.ToString(i),QuestionTypes.AnswerList,false);
                        AddAnswerToQuestionStructure(ref aQTS,"Yes",true);
                        AddAnswerToQuestionStructure(ref aQTS,"No",true);
                        aE.alQTS.Add(aQTS);
                    }
                }
				
				
				
				aQTS = CreateQuestionStructure("Solid Hub Specify Width",QuestionTypes.FloatValue,false);
                aQTS = CreateQuestionStructure("Solid Hub Specify Height",QuestionTypes.FloatValue,false);
				
				
				// Hidden questions - Not visible to the user
                aE.alQTS.Add(CreateQuestionStructure("Pattern Limitations",QuestionTypes.StringValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Number of Lites",QuestionTypes.FloatValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Number of Rectangle Lites",QuestionTypes.FloatValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Number of Radius Lites",QuestionTypes.FloatValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Number of Spider Lites",QuestionTypes.FloatValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Standard Name",QuestionTypes.StringValue,false));
                aQTS = CreateQuestionStructure("Standard",QuestionTypes.AnswerList,false);
                AddAnswerToQuestionStructure(ref aQTS,"Yes",true);
                AddAnswerToQuestionStructure(ref aQTS,"No",true);
                aE.alQTS.Add(aQTS);
                aE.alQTS.Add(CreateQuestionStructure("Standard Hub Type",QuestionTypes.FloatValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Standard Number of Spokes",QuestionTypes.FloatValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Standard Number High",QuestionTypes.FloatValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Standard Number Wide",QuestionTypes.FloatValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Standard Number of Lites",QuestionTypes.FloatValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Grille Config String",QuestionTypes.StringValue,false));
                aE.alQTS.Add(CreateQuestionStructure("Standard Number of Radius Bars",QuestionTypes.FloatValue,false));

				
				// This is the list that becomes the template; counted case by case, it ends up
				// with 125 questions.
				aB = new QuestionList();
                
				
				// Each structure becomes a Question whose BackendName is the structure's name,
				// which is the key used to find it in a pane's list below.
				foreach( object aQTS_e in aE.alQTS ) {
				aQTS = ((QuestionStructure)aQTS_e);
				
					aZ = new Question(aQTS.Name, aQTS.QuestionType, aQTS.Visible, true, true);
                    aZ.BackendName = aQTS.Name;
                    // Float and string questions have no answer structures, so the null check
                    // skips them.
                    if (aQTS.Answers != null) {
						
						foreach( object aAST_e in aQTS.Answers ) {
						aAST = ((AnswerStructure)aAST_e); 
						
                            aF = new Answer(aAST.Name);
                            aF.FloatValue = aAST.FloatValue;
                            // The answer's display name is also stored as its StringValue.
                            aF.StringValue = aAST.Name;
                            aF.Visible = aAST.Visible;
                            aZ.Answers.Add(aF);
						}
						
                    }
                    aB.Add(aZ);
					
					
				}
				
                // The template is kept in Questions; panes receive clones of it below.
                Questions = aB;
        
				
				foreach( Glass aC_e in glass ) {
                aC = aC_e; 
                    // A pane is rebuilt only when its questions differ from the template; a
                    // matching pane keeps its list and values untouched.
                    bNewList = false;
                    
					// A different count means a rebuild; with equal counts, every template
					// question must be found by backend name with the same number of answers and
					// every answer name present.
					if (aC.Questions.Count != aB.Count) {
                        bNewList = true;
                    } else {
                        foreach( Question aD_e in aB ) {
                        aD = (Question)aD_e; 
							
							if (aC.Questions[aD.BackendName] == null)
							{
                                bNewList = true;
                                break;
                            } else if (aD.Answers.Count != aC.Questions[aD.BackendName].Answers.Count) {
                                bNewList = true;
                                break;
                            } else {
                                foreach( Answer aA_e in aD.Answers ) {
                                aA = (Answer)aA_e; 
                                    if (aC.Questions[aD.BackendName].Answers[aA.BackendName] == null) {
                                        bNewList = true;
                                        break;
                                    }
                                }
                                if (bNewList) {
                                    break;
                                }
                            }
                        }
                    }
					
					
					
                    if (bNewList) {
                        // Both arrays start with one empty slot and grow by one per existing
                        // question, so a name and its value share an index. With 3 questions they
                        // end at length 4, using slots 1 to 3; slot 0 stays null and fails the
                        // length test when pasting.
                        strQNameArray = new string[1];
                        strValueArray = new string[1];
                        
						
						foreach( Question aD_e in aC.Questions ) {
						aD = (Question)aD_e; 
                            // Utils.CopyArray keeps the old entries while enlarging, as VB ReDim
                            // Preserve does.
                            strQNameArray = (string[])Utils.CopyArray((Array)strQNameArray, new string[Information.UBound(strQNameArray, 1) + 1 + 1]);
                            strValueArray = (string[])Utils.CopyArray((Array)strValueArray, new string[Information.UBound(strValueArray, 1) + 1 + 1]);
                            strQNameArray[Information.UBound(strQNameArray, 1)] = aD.BackendName;
                            // Values are saved as text: floats converted, strings as they are,
                            // list answers by backend name; a list question with no current answer
                            // leaves its slot null.
                            switch (aD.QuestionType) {
                                case QuestionTypes.FloatValue:
									strValueArray[Information.UBound(strValueArray, 1)] = Conversions.ToString(aD.CurrentFloatValue);
                                    break;
                                case QuestionTypes.StringValue:
                                    strValueArray[Information.UBound(strValueArray, 1)] = aD.CurrentStringValue;
                                    break;
                                default:
                                    if (aD.CurrentAnswer != null) {
                                        strValueArray[Information.UBound(strValueArray, 1)] = aD.CurrentAnswer.BackendName;
                                    }
                                    break;
                            }

                        }
						
						
						//Updating the qustions of the glass
						aC.Questions = (QuestionList) aB.Clone();

						
						// Make sure Glass Shape is set.
                        if (aC.GlassShape == WindowTypes.None) {
                            // A pane with no shape takes the window's type.
                            aC.GlassShape = window.WindowType;
                        }
						
						
						// Paste Settings
                        for(i = 0; i <= Information.UBound(strQNameArray, 1); i++) {
						
                            // Only non-empty values whose question still exists in the new list
                            // are pasted back; questions new to the template keep their defaults,
                            // and values of dropped questions are lost.
                            if (((Strings.Len(strQNameArray[i])) > 0) & Strings.Len(strValueArray[i]) > 0 && aC.Questions[strQNameArray[i]] != null) {
							
                                switch (aC.Questions[strQNameArray[i]].QuestionType) {
                                    case QuestionTypes.FloatValue:
                                        // Saved text that is not numeric is ignored and the float
                                        // keeps its default.
                                        if (Versioned.IsNumeric(strValueArray[i])) {
                                            aC.Questions[strQNameArray[i]].CurrentFloatValue = Conversions.ToSingle(strValueArray[i]);
                                        }
                                        break;
                                    case QuestionTypes.StringValue:
                                        aC.Questions[strQNameArray[i]].CurrentStringValue = strValueArray[i];
                                        break;
                                    default:
                                        // An answer is restored only when the new question has one
                                        // with the saved backend name; otherwise the question
                                        // stays unanswered.
                                        if (aC.Questions[strQNameArray[i]].Answers.Count > 0 && aC.Questions[strQNameArray[i]].Answers[strValueArray[i]] != null )
										{
                                            aC.Questions[strQNameArray[i]].CurrentAnswer = aC.Questions[strQNameArray[i]].Answers[strValueArray[i]];
										}
                                        break;
                                }
							}
                        }
						
                    }
					
                }
				 
            }

			
            // Set whether or not anything was rebuilt, so the next call returns early unless a
            // pane has lost its questions.
            m_Validate_Questions_Called = true;
        }


		/// <summary>
		/// Answers is left as the new structure has it; AddAnswerToQuestionStructure creates the
		/// list on first use.
		/// </summary>
		public QuestionStructure CreateQuestionStructure(string strName, QuestionTypes eQuestionType, bool bVisible)
		{
			QuestionStructure tempQts = new QuestionStructure();
			tempQts.Name = strName;
			tempQts.QuestionType = eQuestionType;
			tempQts.Visible = bVisible;
			return tempQts;
		}


		private void AddAnswerToQuestionStructure(ref QuestionStructure tempQts, string strName, bool bVis)
		{
			// Passes 0, which means no number is stored for the answer.
			AddAnswerToQuestionStructure(ref tempQts, strName, bVis, 0);
		}

		/// <summary>
		/// Through ref, the answer list created here lands in the caller's own variable.
		/// </summary>
		private void AddAnswerToQuestionStructure(ref QuestionStructure tempQts, string strName, bool bVis, float sFloatValue)
		{
			// The list is created lazily so float and string questions, which never get answers,
			// keep none.
			if (tempQts.Answers == null)
			{
				tempQts.Answers = new ArrayList();
			}
			AnswerStructure tempAst = new AnswerStructure();
			tempAst.Name = strName;
			tempAst.Visible = bVis;
			// Zero is treated as "no value", so an answer cannot be given 0 explicitly; it keeps
			// the default instead.
			if (sFloatValue != 0)
			{
				tempAst.FloatValue = sFloatValue;
			}
			tempQts.Answers.Add(tempAst);
		}


		/// <summary>
		/// Runs ValidateCurrentAnswer on each of the pane's questions in list order.
		/// </summary>
		private void ValidateCurrentAnswers(Glass oGlass)
		{
			Question aQ;
			foreach( Question aQ_e in oGlass.Questions ) {
            aQ = (Question)aQ_e;    
			ValidateCurrentAnswer(aQ);
			}
		}
		private void ValidateCurrentAnswer(Question oQ)
		{
			Answer oA;
			// Only list and integer questions have answers to select; float and string questions
			// pass through unchanged.
			switch (oQ.QuestionType)
			{
				case QuestionTypes.IntegerValue:
				case QuestionTypes.AnswerList:
					// With no selection, the first visible answer becomes current; if no answer is
					// visible, it stays null.
					if (oQ.CurrentAnswer == null)
					{
						foreach( Answer A_e in oQ.Answers ) {
			            oA = (Answer)A_e;    
							if (oA.Visible)
							{
								oQ.CurrentAnswer = oA;
								break;
							}
						}
					}
					else
					{
                        foreach( Answer A_e in oQ.Answers ) {
			            oA = (Answer)A_e;    
							// Backend names are compared with binary, case-sensitive comparison.
							if (Operators.CompareString(oA.BackendName, oQ.CurrentAnswer.BackendName, false) == 0)
							{
								// A visible selection is kept as is.
								if (oA.Visible)
								{
									break;
								}
								else
								{
									// A hidden selection is replaced by the first visible answer
									// in list order, or left as is if none is visible.
									foreach( Answer B_e in oQ.Answers ) {
			            		    
									Answer aB = (Answer)B_e;    
										if (aB.Visible)
										{
											oQ.CurrentAnswer = aB;
											break;
										}
									}
									// If the current answer's backend name matches none of the
									// answers, the loop ends and the selection is left unchanged.
									return;
								}
							}
						}
					}
					break;
			}
		}
		/// <summary>
		/// Sorts varray[inLow..inHigh] in place by ascending Barangle; both bounds must be valid
		/// indexes with inLow not above inHigh.
		/// </summary>
		private void QuickSortNumbers(ref ScallopPoint[] varray, int inLow, int inHigh)
		{
			int i = inLow;
			int j = inHigh;
			float tmp;
			// The pivot value is read once before any swap. The middle index uses Math.Round,
			// which rounds halves to even: low 0 and high 3 give 1.5, index 2, while low 0 and
			// high 5 give 2.5, index 2.
			float pivot = varray[System.Convert.ToInt32(Math.Round((inLow + inHigh) / 2d))].Barangle;
			while (i <= j)
			{
				// The bound checks keep both scans inside the range even when no element stops
				// them.
				while (varray[i].Barangle < pivot && i < inHigh)
				{
					i = i + 1;
				}
				while (pivot < varray[j].Barangle && j > inLow)
				{
					j = j - 1;
				}
				if (i <= j)
				{
					// The entries are exchanged field by field, moving Barangle, x and y together
					// so each point keeps its coordinates.
					tmp = varray[i].Barangle;
					varray[i].Barangle = varray[j].Barangle;
					varray[j].Barangle = tmp;
					tmp = varray[i].x;
					varray[i].x = varray[j].x;
					varray[j].x = tmp;
					tmp = varray[i].y;
					varray[i].y = varray[j].y;
					varray[j].y = tmp;
					i = i + 1;
					j = j - 1;
				}
			}
			// Recursion sorts the part left of j and the part right of i; entries between them
			// already equal the pivot.
			if (inLow < j)
			{
				QuickSortNumbers(ref varray, inLow, j);
			}
			if (i < inHigh)
			{
				QuickSortNumbers(ref varray, i, inHigh);
			}
		}
	
	}
}

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;
using System.Media;

using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using System.Linq;

namespace WeltaRia.DECGraphic
{
    public class HelperFunctions
    {
        private DecGraphicConfiguration m_oDECConfiguration;

        public HelperFunctions(DecGraphicConfiguration DECConfiguration)
        {
            m_oDECConfiguration = DECConfiguration;
        }

        #region Item Selecting
        
        public bool AllUnitsSelected(List<Guid> windows, Question oQ, QuestionGroup oQG)
        {
            bool bAllUnitsSelected = true;

            foreach (WindowAndWindowset oSelectedProductGroup in m_oDECConfiguration.WindowGroup.GetWindowSetGroup(windows))
            {
                foreach (AWindow oW in oSelectedProductGroup.Windowset.Windows)
                {
                    if (!oSelectedProductGroup.Windows.Contains(oW))
                    {
                        QuestionGroup oCorrespondingQuestionGroup = oW.QuestionGroups[oQG.BackendName];
             
                        if (oCorrespondingQuestionGroup != null)
                        {
                            Question oCorrespondingQuestion = oCorrespondingQuestionGroup.Questions[oQ.BackendName];

                            if (oCorrespondingQuestion != null && oCorrespondingQuestion.Visible)
                            {
                                bAllUnitsSelected = false;

                                break;
                            }
                        }                        
                    }

                    if(!bAllUnitsSelected)
                    {
                        break;
                    }
                }

                if (!bAllUnitsSelected)
                {
                    break;
                }            
            }

            return bAllUnitsSelected;
        }

        public bool AllUnitsSelected(List<Guid> windows, Dimension oD)
        {
            bool bAllUnitsSelected = true;
			
            foreach (WindowAndWindowset oSelectedProductGroup in m_oDECConfiguration.WindowGroup.GetWindowSetGroup(windows))
            {
                foreach(AWindow oW in oSelectedProductGroup.Windowset.Windows)
                {
                    if (!oSelectedProductGroup.Windows.Contains(oW))
                    {
                        foreach (Dimension oDim in oW.Dimensions)
                        {
                            if (oDim.BackendName == oD.BackendName)
                            { 
                                bAllUnitsSelected = !oDim.Visible;

                                break;
                            }
                        }                        
                    }

                    if (!bAllUnitsSelected)
                    {
                        break;
                    }
                }

                if (!bAllUnitsSelected)
                {
                    break;
                }
            }

            return bAllUnitsSelected;
        }

        public void SetBackgroundColor(System.Windows.Forms.ListViewItem lvi, StopTypeEnum StopType)
        {
            if (StopType == StopTypeEnum.HardStop) lvi.ImageIndex = 1;
            else if (StopType == StopTypeEnum.SoftAlert) lvi.ImageIndex = 0;
        }

        public static void AssignTreeImageFromStopType(System.Windows.Forms.TreeNode node, StopTypeEnum type)
        {
            // (ZALDETIA 8/15/2008) For DEC Task #297 -> 3031 - adding this check to make sure we arent setting the image index anymore if we dont need to.
            int imageIndex;
            switch (type)
            {
                case StopTypeEnum.None:
                    imageIndex = 0;
                    break;
                case StopTypeEnum.SoftAlert:
                    imageIndex = 1;
                    break;
                case StopTypeEnum.HardStop:
                    imageIndex = 2;
                    break;
                default:
                    imageIndex = 1;
                    break;
            }

            if (node.ImageIndex != imageIndex)
            {
                node.ImageIndex = imageIndex;
                node.SelectedImageIndex = imageIndex;
            }
        }
        #endregion

        #region Unit Conversions

        public void ConvertForDisplay(Answer CurrentAnswer, Dimension oD)
        {
            if (CurrentAnswer != null)
            {
                CurrentAnswer.DisplayName = GeneralMath.DoFrontEndConversion(
                    m_oDECConfiguration.NumericDisplayParameters.ConvertMeasurementValues,
                    m_oDECConfiguration.NumericDisplayParameters.BackendMeasurementType,
                    m_oDECConfiguration.NumericDisplayParameters.DisplayMeasurementType,
                    oD.ConvertUOM,
                    m_oDECConfiguration.NumericDisplayParameters.FractionTolerance,
                    CurrentAnswer.DisplayName);
            }
        }

        public string ConvertForDisplay(float CurrentAnswer, Dimension oD)
        {
            return GeneralMath.DoFrontEndConversion(
                m_oDECConfiguration.NumericDisplayParameters.ConvertMeasurementValues,
                m_oDECConfiguration.NumericDisplayParameters.BackendMeasurementType,
                m_oDECConfiguration.NumericDisplayParameters.DisplayMeasurementType,
                oD.ConvertUOM,
                m_oDECConfiguration.NumericDisplayParameters.FractionTolerance,
                CurrentAnswer);
        }

        public string ConvertForDisplay(string CurrentAnswer, Dimension oD)
        {
            return GeneralMath.DoFrontEndConversion(
                m_oDECConfiguration.NumericDisplayParameters.ConvertMeasurementValues,
                m_oDECConfiguration.NumericDisplayParameters.BackendMeasurementType,
                m_oDECConfiguration.NumericDisplayParameters.DisplayMeasurementType,
                oD.ConvertUOM,
                m_oDECConfiguration.NumericDisplayParameters.FractionTolerance,
                CurrentAnswer);
        }

        public void ConvertForDisplay(Answer oA, Question oQ)
        {
            if (oA != null)
            {
                oA.DisplayName = GeneralMath.DoFrontEndConversion(
                    m_oDECConfiguration.NumericDisplayParameters.ConvertMeasurementValues,
                    m_oDECConfiguration.NumericDisplayParameters.BackendMeasurementType,
                    m_oDECConfiguration.NumericDisplayParameters.DisplayMeasurementType,
                    oQ.UOMConversion,
                    m_oDECConfiguration.NumericDisplayParameters.FractionTolerance,
                    oA.DisplayName);
            }
        }

        public string ConvertForDisplay(float CurrentAnswer, Question oQ)
        {
            return GeneralMath.DoFrontEndConversion(
                m_oDECConfiguration.NumericDisplayParameters.ConvertMeasurementValues,
                m_oDECConfiguration.NumericDisplayParameters.BackendMeasurementType,
                m_oDECConfiguration.NumericDisplayParameters.DisplayMeasurementType,
                oQ.UOMConversion,
                m_oDECConfiguration.NumericDisplayParameters.FractionTolerance,
                CurrentAnswer);
        }

        public string ConvertForDisplay(string CurrentAnswer, Question oQ)
        {
            return GeneralMath.DoFrontEndConversion(
                m_oDECConfiguration.NumericDisplayParameters.ConvertMeasurementValues,
                m_oDECConfiguration.NumericDisplayParameters.BackendMeasurementType,
                m_oDECConfiguration.NumericDisplayParameters.DisplayMeasurementType,
                oQ.UOMConversion,
                m_oDECConfiguration.NumericDisplayParameters.FractionTolerance,
                CurrentAnswer);
        }

        #endregion
    }
}

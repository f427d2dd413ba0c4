// The rest of LimitationControl that the part did not hold: what an entry shows, read from its Limitations.
namespace DorroTo.LimitationControl
{
    public partial class LimitationControl
    {
        /// <summary>
        /// The message is the limitation's own. Soft warnings, complete units and mull assessments keep
        /// their own icon; every other level shows the hard warning icon.
        /// </summary>
        private void FillData()
        {
            this.MessageText = this.m_oLimitation.Message;

            switch (this.m_oLimitation.LimitationLevel)
            {
                case WeltaRia.LimitationLevels.SoftWarning:
                    this.m_eWarning = WarningType.SoftWarning;
                    break;
                case WeltaRia.LimitationLevels.UnitIsComplete:
                    this.m_eWarning = WarningType.UnitIsComplete;
                    break;
                case WeltaRia.LimitationLevels.MullAssessment:
                    this.m_eWarning = WarningType.MullAssessment;
                    break;
                default:
                    this.m_eWarning = WarningType.HardWarning;
                    break;
            }
        }
    }
}

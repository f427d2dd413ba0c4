// One A/B test code applied to a quote: the code, its action code, the group and why.
namespace ZALDETIA.CommonLibrary.ABTesting
{
    public class ABTestCode
    {
        public ABTestCode(string code, string actionCode, ABTestGroup group, ABTestGroupReason reason)
        {
            Code = code;
            ActionCode = actionCode;
            Group = group;
            Reason = reason;
        }

        public string Code { get; private set; }
        public string ActionCode { get; private set; }
        public ABTestGroup Group { get; private set; }
        public ABTestGroupReason Reason { get; private set; }
    }
}

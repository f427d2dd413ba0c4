/*
 * Carries a window set and a ChangeUnit flag; both are fixed at construction because the setters
 * are private.
 */
namespace WeltaRia
{
    public class FromProductListSelectionsParameters //PRO-11390
    {
        public FromProductListSelectionsParameters(AWindowset windowSet, bool changeUnit) { WindowSet = windowSet; ChangeUnit = changeUnit; }
        public AWindowset WindowSet { get; private set; }
        public bool       ChangeUnit { get; private set; }
    }
}

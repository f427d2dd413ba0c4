// ISpecialOrder, ISpecialOrderForOrdering, used by Form1.MenuEventHandlers, Form1_DoSpecialOrder and
// FormSpecialOrderList: the special order list form, built in or loaded from AppConfig.SpecialOrderAssembly/
// SpecialOrderListClass; Form1 shows it as a Form.
namespace WeltaRia.SpecialOrder
{
    public interface ISpecialOrder
    {
    }

    /// <summary>A special order list that can order a quote itself: it calls the handler when the quote is ready.</summary>
    public interface ISpecialOrderForOrdering
    {
        void AddEventOnQuoteReadyForOrder(OnQuoteReadyForOrder oOrderDelegate);
    }
}

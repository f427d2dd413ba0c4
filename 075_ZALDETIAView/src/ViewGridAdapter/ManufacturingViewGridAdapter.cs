/*
 * Configures the base grid adapter for manufacturing views: no row formatter, and a
 * CheckBoxBehavior constructed with true.
 */
using DorroTo.GroupGrid;

namespace ZALDETIA.View.ViewGridAdapter
{
    public class ManufacturingViewGridAdapter : ViewGridAdapter
    {
        public ManufacturingViewGridAdapter(GroupGridControl Grid) : base(Grid) { }

        protected override void Init()
        {
            RowFormatter = null;
            CheckBoxBehavior = new CheckBoxBehavior(true);
        }
    }
}

using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// The parameters of a parametric drawing, in the order they were added; a name (sA) may repeat.
    /// </summary>
    public class ParametricItemList : ZALDETIAArrayList
    {
        public new ParametricItem this[int index]
        {
            get { return (ParametricItem)base[index]; }
            set { base[index] = value; }
        }

        /// <summary>The first parameter of that name, or null.</summary>
        public ParametricItem this[string name]
        {
            get
            {
                foreach (ParametricItem item in this)
                    if (item.sA == name)
                        return item;
                return null;
            }
        }
    }
}

/*
 * Builds an observable collection of PartViewModel items from a list of parts sorted by
 * Description, each sharing the same image path and fractional-quantity switch. A null or empty
 * list gives an empty collection.
 */
using ZALDETIA.PartsConfigurator;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace PartSelectorUI
{
    public class PartsViewModel : ObservableCollection<PartViewModel>
    {
        public PartsViewModel(List<Part> parts, string partsImagePath, bool enableFractionalQunantity)
        {
            if (parts != null && parts.Count > 0)
            {
                var sortedParts = parts.OrderBy(p => p.Description).ToList();
                foreach (Part part in sortedParts)
                {
                    PartViewModel partViewModel = new PartViewModel(part, partsImagePath, enableFractionalQunantity);
                    this.Add(partViewModel);
                }
            }
        }
    }
}

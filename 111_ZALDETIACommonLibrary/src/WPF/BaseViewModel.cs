// BaseViewModel, used by the view models of 214, 132 and 031: the base of a WPF view model, which tells bound views
// that a property changed.
using System.ComponentModel;

namespace ZALDETIA.CommonLibrary.WPF
{
    public abstract class BaseViewModel : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}

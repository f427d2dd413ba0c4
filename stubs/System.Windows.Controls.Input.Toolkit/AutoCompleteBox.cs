// Stand-in for the WPF Toolkit's AutoCompleteBox (not served by NuGet): the called members only. A text box that raises
// Populating as the text changes and takes the suggestions its handler sets in ItemsSource; it shows no drop-down.
using System.Collections;

namespace System.Windows.Controls
{
    public delegate void PopulatingEventHandler(object sender, PopulatingEventArgs e);

    public class PopulatingEventArgs : RoutedEventArgs
    {
        public PopulatingEventArgs(string parameter) { Parameter = parameter; }
        public string Parameter { get; private set; }
        public bool Cancel { get; set; }
    }

    public class AutoCompleteBox : TextBox
    {
        public event PopulatingEventHandler Populating;

        public IEnumerable ItemsSource { get; set; }

        /// <summary>Called by a Populating handler once ItemsSource holds the suggestions.</summary>
        public void PopulateComplete() { }

        protected override void OnTextChanged(TextChangedEventArgs e)
        {
            base.OnTextChanged(e);
            Populating?.Invoke(this, new PopulatingEventArgs(Text));
        }
    }
}

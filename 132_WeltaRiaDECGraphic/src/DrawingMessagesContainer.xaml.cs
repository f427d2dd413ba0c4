namespace WeltaRia.DECGraphic
{
    using System.Collections.ObjectModel;
    using System.Windows;
    using System.Windows.Controls;

    /// <summary>
    /// Interaction logic for DrawingMessagesContainer.xaml
    /// </summary>
    public partial class DrawingMessagesContainer : UserControl
    {
        /// <summary>
        /// Initializes a new instance of the DrawingMessagesContainer class.
        /// </summary>
        public DrawingMessagesContainer()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Updates the drawing messages.
        /// </summary>
        /// <param name="messages">The drawing messages.</param>
        public void UpdateMessages(DrawingMessagesViewModel messages)
        {
            // Bindings in the view resolve against this object; passing null clears them.
            this.DataContext = messages;
        }

        /// <summary>
        /// Styles the drawing messages.
        /// </summary>
        /// <param name="mergedDictionary">The merged dictionary.</param>
        public void UpdateStyleDictionary(Collection<ResourceDictionary> mergedDictionary)
        {
            //JIRA 741949 - Adding Styles to resource dictionary only once.

            if (mergedDictionary != null && this.Resources.MergedDictionaries.Count == 0)
            {
                // Runs only while no dictionaries are merged, so repeated calls never add
                // duplicates and later dictionaries are ignored. A null collection changes
                // nothing.
                foreach (ResourceDictionary resource in mergedDictionary)
                {
                    this.Resources.MergedDictionaries.Add(resource);
                }
            }
        }
    }
}

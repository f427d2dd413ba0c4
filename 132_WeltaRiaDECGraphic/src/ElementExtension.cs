/*
 * A markup extension that builds a Binding from one "Element.Path" string. The text is split at
 * the first dot: "txt.Text" gives ElementName "txt" and Path "Text", and "a.b.c" gives "a" and
 * "b.c".
 */
namespace WeltaRia.DECGraphic {
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using System.Windows.Markup;

    public class ElementExtension : MarkupExtension {
        private Binding _binding;

        public ElementExtension(string nameAndSimplePath) {
            this._binding = new Binding();
            // With no dot, pos is -1 and Substring(0, -1) throws.
            int pos = nameAndSimplePath.IndexOf('.');
            this._binding.ElementName = nameAndSimplePath.Substring(0, pos);
            this._binding.Path = new PropertyPath(nameAndSimplePath.Substring(pos + 1, nameAndSimplePath.Length - pos - 1));
        }

        public override object ProvideValue(IServiceProvider serviceProvider) {
            return this._binding.ProvideValue(serviceProvider);
        }
    }
}

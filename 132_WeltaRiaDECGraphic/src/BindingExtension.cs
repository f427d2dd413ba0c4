// BindingExtension: declared by none of the assemblies 132 references (WPF has no type of that name); used by
// its one caller, LambdaExtension.ProvideValue, which gives a BindingExtension it is set on a multi-value
// converter, as it does a MultiBinding. Its name makes it a markup extension, like LambdaExtension beside it. It
// says nothing of what it binds or provides: it stays abstract, and nothing in the checkout derives from it.
namespace WeltaRia.DECGraphic {
    using System.Windows.Markup;

    public abstract class BindingExtension : MarkupExtension {
    }
}

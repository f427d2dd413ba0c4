// The controls of the quote header are internal: the tests reach them as BaseQuoteHeader does.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Suite.Tests")]

using System.Diagnostics.CodeAnalysis;

[assembly: SuppressMessage("Microsoft.Design", "CA1709:IdentifiersShouldBeCasedCorrectly", MessageId = "PK", Justification = "PK Stands for ParKit, this is a well know terminology")]

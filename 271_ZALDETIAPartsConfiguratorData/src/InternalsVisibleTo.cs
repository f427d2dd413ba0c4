// The suite's tests read rows and security restrictions through the part's internal helpers (DataAccessCommon).
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Suite.Tests")]

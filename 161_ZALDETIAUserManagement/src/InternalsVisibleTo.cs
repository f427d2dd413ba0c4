// The suite's tests reach the permission rules that the user management forms run (UserManagementBusinessLogic).
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Suite.Tests")]

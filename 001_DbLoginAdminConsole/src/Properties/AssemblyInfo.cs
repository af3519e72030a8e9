using System.Reflection;

// The product name the sign-in checks (Application.ProductName) and the version the About box shows.
[assembly: AssemblyTitle("DbLoginAdminConsole")]
[assembly: AssemblyProduct("DbLogin Admin Console")]
[assembly: AssemblyVersion("1.0.0.0")]

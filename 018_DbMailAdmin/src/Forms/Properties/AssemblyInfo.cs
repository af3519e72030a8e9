using System.Reflection;

// The product name the sign-in checks (Application.ProductName) and the version the About box shows.
[assembly: AssemblyTitle("DbMailAdmin")]
[assembly: AssemblyProduct("DbMailAdmin")]
[assembly: AssemblyVersion("1.0.0.0")]

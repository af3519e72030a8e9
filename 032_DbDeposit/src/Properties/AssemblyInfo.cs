using System.Reflection;

// The name the login library grants through the user's DbArchive application.
[assembly: AssemblyProduct("DbDeposit Client")]
[assembly: AssemblyTitle("DbDeposit")]
[assembly: AssemblyVersion("1.0.0.0")]

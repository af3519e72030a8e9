Imports System.Reflection

<Assembly: AssemblyTitle("DbArchive Email Mappings Editor")>
<Assembly: AssemblyDescription("Maps the fields of DbArchive tables to the fields of archived e-mails (sender, recipient, subject, ...).")>
<Assembly: AssemblyProduct("DbArchive Email Mappings Editor")>
<Assembly: AssemblyVersion("1.0.0.0")>

Imports System.Runtime.CompilerServices

' The tests drive the wizard through its forms' default instances (My.Forms).
<Assembly: InternalsVisibleTo("r9sp1.Tests")>

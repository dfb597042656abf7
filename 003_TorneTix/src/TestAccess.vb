' Lets the test project reach the program's modules (most are Friend: "Module X" without Public), so tests call what the commands call.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("TorneTix.Tests")>

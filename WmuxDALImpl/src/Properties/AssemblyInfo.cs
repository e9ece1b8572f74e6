using System.Runtime.CompilerServices;

// The tests reach 009's internal helpers (bulk-configuration rules). The build writes no assembly
// attributes of its own (GenerateAssemblyInfo is off in Directory.Build.props).
[assembly: InternalsVisibleTo("UnitTests")]

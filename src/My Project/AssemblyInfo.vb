' GenerateAssemblyInfo is off in the project, so its InternalsVisibleTo items are not written: the
' tests reach the forms' Friend controls through this attribute.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("CodigoBarras.Tests")>

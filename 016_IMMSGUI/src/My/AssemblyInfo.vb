' The tests reach the program's Friend modules (SiteControllerBuilder) and the smart menu's items.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("IMMS.Tests")>

' Lets the tests (tests/Licence.Tests) reach the Friend record store and dialog.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Licence.Tests")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("WeltaVex.Tests")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("LicenceVeto.Tests")>

' Lets the tests (tests/Licence.Tests) reach the Friend record store and dialog.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Licence.Tests")>

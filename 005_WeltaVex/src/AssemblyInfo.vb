' Lets the job tests (tests/WeltaVex.Tests) fill the plug-in's dialogs as a user does.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("WeltaVex.Tests")>

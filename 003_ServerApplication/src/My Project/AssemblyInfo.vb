' The tests of 003 (tests/ServerApplication.Tests) drive the windows through their Friend controls and the module's globals.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ServerApplication.Tests")>

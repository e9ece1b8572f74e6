' The Visual Basic tests (tests/VbTests) reach the wizards' Friend controls and pages.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("VbTests")>

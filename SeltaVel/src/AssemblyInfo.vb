' Written for the build: the Visual Basic tests (tests/VbTests) drive the forms' controls, which the
' designers declare Friend.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("VbTests")>

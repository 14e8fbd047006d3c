' The VB tests (tests/VBTests/002) reach the Micros module's Friend rules.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("LiveLink.VBTests")>

' The tests of LockView's jobs (tests/LockView.Tests) reach its Friend forms and modules.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("LockView.Tests")>

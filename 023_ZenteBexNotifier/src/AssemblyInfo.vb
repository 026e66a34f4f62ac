' Lets tests/Notifier.Tests call the Notifier's modules (they are Friend).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Notifier.Tests")>

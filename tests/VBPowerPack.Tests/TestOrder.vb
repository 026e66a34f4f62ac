' Mono's libgdiplus and its WinForms are not safe for use from several threads at once: forms,
' dialogs and printing of different test classes running side by side crash the test host
' (SIGSEGV in GdipMeasureString). The classes of this assembly therefore run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

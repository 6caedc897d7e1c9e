' The tests share the current directory, the configuration path and the WinForms message loop.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' The tests set the program's one command line and show its forms: one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

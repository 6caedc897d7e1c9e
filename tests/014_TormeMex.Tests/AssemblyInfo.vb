' The tests share the SecurityManager and SQLiteSecurityConnector singletons, one local store and the WinForms message loop.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

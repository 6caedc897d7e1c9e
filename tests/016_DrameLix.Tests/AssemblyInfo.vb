' The tests share the DataSourceManager, BeltadorMailManager and DrameLix_Info singletons and the working folder.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The tests share the configuration folder (ConfigurationDataPath) and the CacheAgent singleton.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

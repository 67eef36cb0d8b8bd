' The jobs share the registry, the settings file and the open forms: run the tests one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Imports Xunit

' The tests share the program's module variables and the environment: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

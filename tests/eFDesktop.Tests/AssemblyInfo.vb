' The screens share the program's default form instances, its settings and one data stand-in port.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

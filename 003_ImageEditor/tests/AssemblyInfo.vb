' The tests start the program's windows on one shared display; they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

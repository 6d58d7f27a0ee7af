' The add-in keeps its state in modules, as one add-in in one Outlook does: the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' The panels are Windows Forms controls: the tests run one after another on one thread.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

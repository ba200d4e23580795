' Forms share one message loop under Mono: the tests run one at a time, all on one thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

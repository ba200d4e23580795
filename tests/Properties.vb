' Forms share one message loop under Mono: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Controls share Mono's one X connection: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

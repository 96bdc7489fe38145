' The dictionary and the converters keep shared state, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

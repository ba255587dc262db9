' Mono's runtime has crashed here while several test classes loaded types at the same time, so
' the test classes run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

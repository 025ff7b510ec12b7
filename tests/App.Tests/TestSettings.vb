' Windows Forms under Mono is not safe to use from several threads at once: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

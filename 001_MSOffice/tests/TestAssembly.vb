' The stand-in hosts register themselves as running (stubs/GetObject.vb), so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

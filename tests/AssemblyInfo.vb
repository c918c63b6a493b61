' The part keeps its state in modules (the host object, the active data, the R session) and the
' dialogs share one UI thread, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The forms and message boxes of all parts share one UI thread's worth of state under Mono, so
' the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

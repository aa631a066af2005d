' The library keeps the signed-in user, the validate action helper and the trace log in shared
' state, so its tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

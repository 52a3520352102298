Imports Xunit

' The tests share one database and the engine's session globals and disk caches: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

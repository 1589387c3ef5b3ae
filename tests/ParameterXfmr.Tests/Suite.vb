' The tests share the licence state (Mono's registry), the current directory and the host's pick answers,
' so they run one at a time, on one thread (a window's messages, and those Mono's synchronization context posts,
' go to the thread that made it).
<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

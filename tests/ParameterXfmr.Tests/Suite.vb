' The tests share the licence state (Mono's registry), the current directory and the host's pick answers,
' so they run one at a time, on one thread (a window's messages, and those Mono's synchronization context posts,
' go to the thread that made it).
<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

Module Suite

    ''' <summary>The Bridge in build/, whose Update&lt;X&gt; commands the ribbon runs.</summary>
    Public ReadOnly BridgeDll As String = Path.Combine(Root, "build", "2025Bridge.dll")
    Public ReadOnly Settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "BradeRia Files", "RFSettings.ini")

End Module

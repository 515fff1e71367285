Imports Xunit

'WinForms under Mono crashes when forms are made on two test threads at once: the test classes run one by one.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Mono's WinForms crashes when forms are used from parallel tests.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

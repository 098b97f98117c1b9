' Mono's WinForms runs one message loop driver for the whole process: forms made on several test
' threads at once can deadlock, so the test classes run one after the other.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

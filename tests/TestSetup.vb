' The tests share vault.bin, settings.json and backups\ beside the test assembly, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

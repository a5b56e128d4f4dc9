// The tests share one database file and one display: run them one at a time.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

using Xunit;

// GlobalConfig, IOManager and the current folder are process-wide.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

using Xunit;

// Windows Forms under Mono: controls are made on one test thread at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

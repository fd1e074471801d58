using Xunit;

// Under Mono the test hosts run one test at a time: Windows Forms controls are made on one thread,
// GlobalConfig, IOManager and the current folder are process-wide, and parallel collections crashed
// the DraraLio test host now and then.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

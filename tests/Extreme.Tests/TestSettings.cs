// Tests run one at a time: the library's providers are process-wide static settings, and the test host under Mono
// crashed now and then when tests ran in parallel.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

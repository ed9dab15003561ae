using Xunit;

// The cache, the session and the settings live in the one MemoryCache of the process.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

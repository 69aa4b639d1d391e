/*
 * Checks that TwoEventArgs' short and long names share values, and that EMNextStep and
 * EMEndContinue cast into each other. The assembly attribute stops tests from running in parallel,
 * because other tests change the process directory and the thread cultures.
 */
using Mana.Contracts.Share;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Mana.Tests
{
    public class ContractsTests
    {
        [Fact]
        public void TwoEventArgsAliasesReadAndWriteTheSameValues()
        {
            // Writing through m1 and reading through mValue1 shows that both names use the same
            // storage.
            var args = new TwoEventArgs<int, string>(1, "a");
            args.m1 = 2;
            args.mValue2 = "b";
            Assert.Equal(2, args.mValue1);
            Assert.Equal("b", args.m2);
        }

        [Fact]
        public void NextStepAndEndContinueCastIntoEachOther()
        {
            Assert.Equal(EMEndContinue.resultEnd, (EMEndContinue)EMNextStep.nextEnd);
            Assert.Equal(EMEndContinue.resultContinue, (EMEndContinue)EMNextStep.nextContinue);
            Assert.Equal(EMNextStep.nextRetry, (EMNextStep)EMEndContinue.resultRetry);
        }
    }
}

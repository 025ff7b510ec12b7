using Extreme.Mathematics;
using Extreme.Mathematics.Optimization;
using Xunit;

namespace Extreme.Tests
{
    public class NonlinearProgramBoundsTests
    {
        [Fact]
        public void BoundsAndSumConstraintAsTheGarchFitSetsThem()
        {
            // min (x - 1)² + (y - 2)² with 0 ≤ x, y ≤ 1.5 and 0 ≤ x + y ≤ 2: the nearest point of
            // the line x + y = 2 to (1, 2) is (0.5, 1.5), inside the box; the value is 0.5.
            var program = new NonlinearProgram(2);
            program.ObjectiveFunction = v => (v[0] - 1) * (v[0] - 1) + (v[1] - 2) * (v[1] - 2);
            program.ObjectiveGradient = (v, g) => { g[0] = 2 * (v[0] - 1); g[1] = 2 * (v[1] - 2); return g; };
            for (int i = 0; i < 2; i++)
            {
                program.Variables[i].LowerBound = 0;
                program.Variables[i].UpperBound = 1.5;
            }
            program.AddLinearConstraint("Sum", Vector.Create(1.0, 1.0), 0, 2);
            program.InitialGuess = Vector.Create(0.1, 0.1);
            var x = program.Solve();
            Assert.Equal(0.5, x[0], 7);
            Assert.Equal(1.5, x[1], 7);
            Assert.Equal(0.5, program.OptimalValue, 7);
        }
    }
}

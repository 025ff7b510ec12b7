using Extreme.Statistics;
using Xunit;

public class AnovaTableTests
{
    [Fact]
    public void ModelRowsAreTestedAgainstTheErrorRow()
    {
        // Two terms of 1 df with SS 30 and 50, error SS 20 on 10 df: the complete model has
        // 2 df, MS 40, F = 40 / 2 = 20, and for F(2, 10) P(F > f) = (1 + 2f/10)^-5 = 5^-5.
        var table = new AnovaTable(4);
        table[0] = new AnovaModelRow(table, "a", 1, 30);
        table[1] = new AnovaModelRow(table, "b", 1, 50);
        table[0] = new AnovaRow(table, "error", 10, 20, AnovaRowType.Error);
        table[0] = new AnovaRow(table, "total", 12, 100, AnovaRowType.Total);
        Assert.Equal("a", table.GetModelRow(0).Caption);
        Assert.Equal(15.0, table.GetModelRow(0).FStatistic, 12);
        Assert.Equal(20.0, table.CompleteModelRow.FStatistic, 12);
        Assert.Equal(1.0 / 3125, table.CompleteModelRow.PValue, 12);
    }
}

public class ModelFormulaTests
{
    [Fact]
    public void FormulaSplitsIntoDependentAndIndependentNames()
    {
        string dependent;
        string[] independent;
        UnivariateModel.ParseFormula(" y ~ x1 + x2 ", out dependent, out independent);
        Assert.Equal("y", dependent);
        Assert.Equal(new[] { "x1", "x2" }, independent);
        Assert.Throws<System.FormatException>(() => UnivariateModel.ParseFormula("y = x", out dependent, out independent));
    }
}

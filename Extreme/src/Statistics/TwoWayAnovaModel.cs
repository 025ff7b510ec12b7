namespace Extreme.Statistics {
    using System;
    using System.Data;
    using System.Linq;
    using System.Text;
    using Extreme.Mathematics;
    using Extreme.Statistics.Distributions;
    using SPT = Extreme.Statistics.Tests.SimpleHypothesisTest;

    /// <summary>
    /// Represents a two-factor analysis of variance.
    /// </summary>
    public class TwoWayAnovaModel: AnovaModel {

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="TwoWayAnovaModel"/> class
        /// with a specific data table and column names.
        /// </summary>
        /// <param name="dataTable">A <see cref="System.Data.DataTable"/>.</param>
        /// <param name="factor1Column">The name of the column in <paramref name="dataTable"/> that holds the values of the first factor.</param>
        /// <param name="factor2Column">The name of the column in <paramref name="dataTable"/> that holds the values of the second factor.</param>
        /// <param name="observationColumn">The name of the column in <paramref name="dataTable"/> that holds the observations to analyze.</param>
        public TwoWayAnovaModel(DataTable dataTable, string factor1Column, string factor2Column, string observationColumn)
            : base(5, dataTable, observationColumn, new string[] { factor1Column, factor2Column }) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="TwoWayAnovaModel"/> class
        /// with specific observations and factors.
        /// </summary>
        /// <param name="observationVariable">A <see cref="NumericalVariable"/> that holds the observations.</param>
        /// <param name="factorVariable1">A <see cref="CategoricalVariable"/> that holds the factor values.</param>
        /// <param name="factorVariable2">A <see cref="CategoricalVariable"/> that holds the factor values.</param>
        public TwoWayAnovaModel(NumericalVariable observationVariable, CategoricalVariable factorVariable1, CategoricalVariable factorVariable2)
            : base(observationVariable, new Variable[] { factorVariable1, factorVariable2 }) { }


        /// <summary>
        /// Initializes a new instance of the <see cref="TwoWayAnovaModel"/> class
        /// using specific variables for observations and factors.
        /// </summary>
        /// <param name="variables">The <see cref="VariableCollection"/>.</param>
        /// <param name="observationColumn">The name of the variable to analyze.</param>
        /// <param name="factorColumn1">The name of the variable defining the first factor group memberships.</param>
        /// <param name="factorColumn2">The name of the variable defining the second factor group memberships.</param>
        public TwoWayAnovaModel(VariableCollection variables, string observationColumn, string factorColumn1, string factorColumn2)
            : base(variables, observationColumn, new string[] { factorColumn1, factorColumn2 }) { }
        #endregion

        #region ANOVA-related methods

        /// <summary>
        /// Compute the <see cref="AnovaModel"/>.
        /// </summary>
        protected override void ComputeModel() {
            // The formulas below need equal observations per cell, so unbalanced designs are
            // rejected once the cells are computed.
            Cells.Compute();
            if (!Cells.IsBalanced)
                throw AnovaModel.CreateUnbalancedDesignException();
            if (Cells.ObservationsPerCell < 1) {
                throw new InsufficientDataException(2, 0);
            }
            // Number of valid cells within factor 1
            int factor1Count = 0;
            // Number of valid cells within factor 2
            int factor2Count = 0;
            // Number of valid cells within an interaction
            int interactionCount = 0;

            // Sum of squares - For each factor, we use the method described in Montgomery p. 140:
            //   SSfactor1 = (1/b) Sum_i_a y_i.^2 - y_..^2/(ab)
            //   SSfactor2 = (1/a) Sum_j_b y_.j^2 - y_..^2/(ab)
            //   SSinteraction = (1/n) Sum_i_a Sum_j_b y_ij.^2 - y_..^2/(ab) - SSfactor1 - SSfactor2
            Cell
                grandTotal = Cells[Cell.All, Cell.All];
            object[]
                factor1Groups = GetFactor(0).Levels,
                factor2Groups = GetFactor(1).Levels;

            // Factor 1
            double
                correctionTerm = (grandTotal.Mean * grandTotal.Sum),
                factor1Sum = 0.0;
            foreach (object factor1Group in factor1Groups) {
                Cell cell = Cells[factor1Group, Cell.All];
                // Skip empty cells:
                if (cell.Count <= 0) continue;
                // Sum times Mean of a level equals y_i.²/(bn), one term of the factor sum of
                // squares.
                factor1Sum += cell.Sum * cell.Mean;
                factor1Count++;
            }
            // Degrees of freedom count only non-empty levels. For example, 3 populated levels give
            // 2.
            SetAnovaModelRow(0, IndependentVariables[0].Name, factor1Count - 1, factor1Sum - correctionTerm);

            // Factor 2
            double
                factor2Sum = 0.0;
            foreach (object factor2Group in factor2Groups) {
                Cell cell = Cells[Cell.All, factor2Group];
                // Skip empty cells:
                if (cell.Count <= 0) continue;
                factor2Sum += cell.Sum * cell.Mean;
                factor2Count++;
            }
            SetAnovaModelRow(1, IndependentVariables[1].Name, factor2Count - 1, factor2Sum - correctionTerm);

            // Interaction factor1 * factor2
            double
                interactionSum = 0.0;
            foreach (object factor1Group in factor1Groups) {
                foreach (object factor2Group in factor2Groups) {
                    Cell cell = Cells[factor1Group, factor2Group];
                    // Skip empty cells:
                    if (cell.Count <= 0) continue;
                    interactionSum += cell.Sum * cell.Mean;
                    interactionCount++;
                }
            }
            // Interaction SS = cells term - factor1 term - factor2 term + correction, because the
            // correction is subtracted once in each factor SS.
            SetAnovaModelRow(2, StringResources.GetString("cInteraction"), (factor1Count - 1) * (factor2Count - 1), interactionSum - factor1Sum - factor2Sum + correctionTerm);

            // Error
            SetAnovaRow(AnovaRowType.Error, StringResources.GetString("cWithinGroups"), grandTotal.Count - GetFactor(0).Count * GetFactor(1).Count, grandTotal.SumOfSquares - interactionSum);

            // Total
            SetAnovaRow(AnovaRowType.Total, StringResources.GetString("cTotal"), grandTotal.Count - 1, grandTotal.SumOfSquares - correctionTerm);
        }

        /// <summary>
        /// Gets an <see cref="AnovaModelRow"/> that contains information about the first factor.
        /// </summary>
        /// <value>An <see cref="AnovaModelRow"/>.</value>
        public AnovaModelRow FirstFactorRow {
            get {
                return AnovaTable.GetModelRow(0);
            }
        }

        /// <summary>
        /// Gets an <see cref="AnovaModelRow"/> that contains information about the second factor.
        /// </summary>
        /// <value>An <see cref="AnovaModelRow"/>.</value>
        public AnovaModelRow SecondFactorRow {
            get {
                return AnovaTable.GetModelRow(1);
            }
        }

        /// <summary>
        /// Gets an <see cref="AnovaModelRow"/> that contains information about the the interaction.
        /// </summary>
        /// <value>An <see cref="AnovaModelRow"/>.</value>
        public AnovaModelRow InteractionRow {
            get {
                return AnovaTable.GetModelRow(2);
            }
        }

        /// <summary>
        /// Returns a <see cref="SimpleHypothesisTest"/> object that can be used to test, if the data
        /// meets the assumption of being additive (no interaction).
        /// </summary>
        /// <returns>A <see cref="SimpleHypothesisTest"/> object.</returns>
        public SPT GetTukeyTestOfAdditivity() {
            #region Formula
            /*
             * The test uses the variable
             * 
             *      _u_ = P_2
             *           ___________________
             *          (Q_1 R_2_1 * Q_2 R_2_2)
             * 
             * where
             * 
             *     P_2 = Sum( (y(i)(.) - y(.)(.)) * (y(.)(j) - y(.)(.)) * y(i)(j) ) -
             *           y(.)(.) / (Sum(y(i)(j))^2) *
             *           Sum( Sum(
             *             (y(i)(.) - y(.)(.)) * (y(.)(j) - y(.)(.)) *
             *             y(i)(j) ) )
             *           
             *           =
             *           
             *           Sum( (y(i)(.) - y(.)(.)) * (y(.)(j) - y(.)(.)) * y(i)(j) )
             *
             *     since Sum( sum( (y(i)(.) - y(.)(.)) * (y(.)(j) - y(.)(.)) * y(i)(j) ) ) = 0,
             *           
             *     Q_1 = Sum( y(i)(.) - y(.)(.) )^2
             *     
             *     Q_2 = Sum( y(.)(j) - y(.)(.) )^2
             *
             *     R_2_1 = I - Sum( (y(i)(.) - y(.)(.)) )^2 / Q1
             *
             *                 = A - a
             *
             *                 where a = Sum( (y(i)(.) - y(.)(.))^2 )
             *
             *     R_2_2 = J - Sum( (y(.)(j) - y(.)(.)) )^2 / Q2
             *
             *                 = K - k
             *
             *                 where k = Sum( (y(.)(j) - y(.)(.))^2 )
             *     
             *
             * Where the statistic is distribued according to F(1, df = (I-1)(J-1) - 1)
             *
             *      _u_ = P_2
             *           _____________
             *          (Q_1 R_2_1 * Q_2 R_2_2)
             *      =
             *           [Sum( (y(i)(.) - y(.)(.)) * (y(.)(j) - y(.)(.)) * y(i)(j) )]^2
             *           ________________________________________________
             *           [Sum( (y(i)(.) - y(.)(.))^2 )]
             *     ((A - a)*(B - b)) * [sum( y(.)(j) - y(.)(.) )^2]
             *           
             *           = 
             *           
             *             Sum( (y(i)(.) - y(.)(.)) * (y(.)(j) - y(.)(.)) * y(i)(j) )^2
             *             ____________________________________________________
             *             [Sum( (y(i)(.) - y(.)(.))^2 ) * Sum( y(.)(j) - y(.)(.) )^2]
             */
            #endregion
            double P2 = 0.0, Q1 = 0.0, Q2 = 0.0, ssInteraction = 0.0;
            object[]
                I = GetFactor(0).Levels,
                J = GetFactor(1).Levels;
            double
                yDotDot = Cells[Cell.All, Cell.All].Mean;
            foreach (object i in I) {
                double yDotDotI = Cells[i, Cell.All].Mean;
                // Q1 is accumulated once per level of the first factor, so it is the sum of
                // squared row-mean deviations.
                Q1 += Elementary.Pow(yDotDotI - yDotDot, 2);
                foreach (object j in J) {
                    double
                        yDotDotJ = Cells[Cell.All, j].Mean;
                    // Uses each cell's total rather than its mean, so with n observations per cell
                    // P2 is n times the per-mean form.
                    P2 += (Cells[i, j].Sum * (yDotDotI - yDotDot) * (yDotDotJ - yDotDot));
                    // Interaction sum of squares, used as the residual for the test.
                    ssInteraction += Cells[i, j].Count * Elementary.Pow(Cells[i, j].Mean - yDotDotI - yDotDotJ + yDotDot, 2);
                }
            }
            // Q2 is the sum of squared column-mean deviations.
            foreach (object j in J)
                Q2 += Elementary.Pow(Cells[Cell.All, j].Mean - yDotDot, 2);
            // (I-1)(J-1) - 1 expanded. For example, I = 3 and J = 4 give 12 - 3 - 4 = 5.
            int df = I.Length * J.Length - I.Length - J.Length;
            // When every row mean or every column mean equals the grand mean, Q1 or Q2 is zero and
            // the statistic becomes NaN or infinity.
            double ssNonAdditivity = P2 * P2 / (Cells.ObservationsPerCell * Q1 * Q2);
            return new SPT(ssNonAdditivity * df / (ssInteraction - ssNonAdditivity), new FDistribution(1, df));
        }

        #endregion
    }
}

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// Golden-section search that shrinks a bracket with a fixed ratio per step and uses no
    /// interpolation.
    /// </summary>
    public class GoldenSectionOptimizer : OneDimensionalOptimizer
    {
        private const double GoldenSectionRatio = 0.3819660112501051;
        
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="GoldenSectionOptimizer"/> class.
		/// </summary>
		public GoldenSectionOptimizer()
			:this(ExtremumType.Minimum) {
		}
		
		/// <summary>
		/// Initializes a new instance of the <see cref="GoldenSectionOptimizer"/> class
		/// with the specified extremum type.
		/// </summary>
		/// <param name="extremumType">The <see cref="Optimization.ExtremumType"/> of the function extremum.</param>
		public GoldenSectionOptimizer(ExtremumType extremumType)
            : base(extremumType) {
        }

		#endregion

		#region Nonlinear optimization methods

		protected override void OnInit() {
			base.OnInit();
			if (!IsBracketValid)
                FindBracket();
        }

		protected override void Iterate() {
			double center = O.Center;

			double centerValue = O.CenterValue;

			double leftWidth = center - O.LowerBound;

			double rightWidth = O.UpperBound - center;

			// The trial is placed 0.382 of the way into the larger side, e.g. a left width of 1
			// and a right width of 3 put the trial at center + 1.146.
			double trial = O.Center + GoldenSectionRatio * (rightWidth > leftWidth ? rightWidth : -leftWidth);

			double trialValue = Evaluate(trial);

			// An improving trial becomes the center and the old center becomes the bound on its
			// side; otherwise the trial becomes the bound.
			if (trialValue <= centerValue) 
			{
				if (trial < center)
					O.UpperBound = O.Center;
				else 
					O.LowerBound = O.Center;
				
				O.Center = trial;

                O.CenterValue = trialValue;
			}
			else 
			{
				if (trial < center) 
					O.LowerBound = trial;
				else 
					O.UpperBound = trial;
			}
		}
		#endregion
    }
}

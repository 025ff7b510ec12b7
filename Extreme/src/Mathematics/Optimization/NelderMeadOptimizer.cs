using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization
{
  /// <summary>
  /// Implements the Nelder-Mead or Downhill Simplex method for minimization of real functions.
  /// </summary>
  /// <threadsafety static="true" instance="false" />
  public sealed class NelderMeadOptimizer : MultidimensionalOptimizer
  {
    // The scale of the initial simplex.
    Vector scale;

    // The function values and vertices of the current simplex.
    DenseVector functionValues;
    DenseVector[] points;

    // Temporary variables
    DenseVector v;
    DenseVector point;
    DenseVector searchPoint;
    DenseVector tempPoint;

    // Indexes of the lowest, the highest and the second highest function value.
    int maxIndex, minIndex, highestValueIndex;
    double redFac;

    // Coefficients for movement of vertices
    double expansionFactor = 2.0;
    double contractionFactor = 0.5;
    double reflectionFactor = -1.0;
    double shrinkageFactor = 0.5;

    /// <summary>
    /// Constructs a <see cref="NelderMeadOptimizer" />.
    /// </summary>
    public NelderMeadOptimizer()
      : base(false)
    {
    }

    /// <summary>
    /// Gets or sets a <see cref="Vector" />.
    /// </summary>
    /// <remarks>
    /// <para>
    /// The Nelder-Mead method starts out with an initial simplex, consisting
    /// of first the initial guess for the minimum, and a set of additional
    /// points. Each new, additional point is 
    /// equal to the initial guess point, plus a coordinate-wise multiple of the scale vector. 
    /// If the scale vector
    /// has every element set to 0.1, then a unit simplex is formed by the initial
    /// guess and the new points. The unit simplex is the simplex whose
    /// vertices all are at a unit distance from the center. The scaling by the vector shapes and scales the simplex
    /// to fit the problem.
    /// </para>
    /// <para>
    /// The default scale vector has every element set to 0.1.
    /// </para>
    /// </remarks>
    public Vector Scale
    {
      get { return scale; }
      set
      {
        scale = value;
      }
    }

    /// <summary>
    /// Gets or sets the expansion factor used in the Nelder-Mead algorithm.
    /// </summary>
    /// <value>The expansion factor. The default value is 2.0.</value>
    /// <exception cref="System.ArgumentOutOfRangeException">
    /// Thrown if the value is less than or equal to 1.0.
    /// </exception>
    /// <remarks>
    /// The expansion factor affects how far away from the centroid the new
    /// point is placed if the algorithm decides to expand.
    /// </remarks>
    public double ExpansionFactor
    {
      get { return expansionFactor; }
      set
      {
        if (value <= 1.0)
          throw new ArgumentOutOfRangeException("value");

        expansionFactor = value;
      }
    }

    /// <summary>
    /// Gets or sets the reflection factor used in the Nelder-Mead algorithm.
    /// </summary>
    /// <value>
    /// The reflection factor. The default value is -1.0.
    /// </value>
    /// <exception cref="System.ArgumentOutOfRangeException">
    /// Thrown if the value is greater than or equal to zero.
    /// </exception>
    /// <remarks>
    /// The reflection factor results in a point placed on the other side
    /// of the centroid from the worst point, if the distance from the centroid
    /// to that point is multiplied with the reflection coefficient. The
    /// default value, -1, results in a perfect reflection through the center.
    /// </remarks>
    public double ReflectionFactor
    {
      get { return reflectionFactor; }
      set
      {
        if (value >= 0.0)
          throw new ArgumentOutOfRangeException("value");

        reflectionFactor = value;
      }
    }

    /// <summary>
    /// Gets or sets the contraction factor used in the Nelder-Mead algorithm.
    /// </summary>
    /// <value>
    /// The contraction factor. The default value is 0.5.
    /// </value>
    /// <exception cref="System.ArgumentOutOfRangeException">
    /// Thrown if the value is less than or equal to zero 
    /// or larger than or equal to one.
    /// </exception>
    /// <remarks>
    /// The contraction factor is used during contraction of the simplex.
    /// </remarks>
    public double ContractionFactor
    {
      get { return contractionFactor; }
      set
      {
        if (value <= 0.0 || value >= 1.0)
          throw new ArgumentOutOfRangeException("value");

        contractionFactor = value;
      }
    }

    /// <summary>
    /// Gets or sets the shrinkage factor used in the Nelder-Mead algorithm.
    /// </summary>
    /// <value>
    /// The shrinkage factor. The default value is 0.5.
    /// </value>
    /// <exception cref="System.ArgumentOutOfRangeException">
    /// Thrown if the value is less than or equal to zero 
    /// or larger than or equal to one.
    /// </exception>
    /// <remarks>
    /// The shrinkage factor determines how much the simplex is reduced in
    /// size if the reflection fails. 
    /// </remarks>
    public double ShrinkageFactor
    {
      get { return shrinkageFactor; }
      set
      {
        if (value <= 0.0 || value >= 1.0)
          throw new ArgumentOutOfRangeException("value");

        shrinkageFactor = value;
      }
    }

    protected override void OnInit()
    {
      base.OnInit();

      redFac = 1.0 / Dimensions;

      // If the scale vector is null, create a default scale vector
      if (scale == (Vector)null || scale.Length != Dimensions)
        scale = new ConstantVector(Dimensions, 0.1);

      functionValues = Vector.Create(Dimensions + 1);
      // v always holds the sum of all vertices. Every step that replaces a vertex subtracts the
      // old one and adds the new one, so the centroid can be found without summing again.
      v = Vector.Create(Dimensions);
      tempPoint = Vector.Create(Dimensions);
      searchPoint = Vector.Create(Dimensions);
      point = Vector.Create(Dimensions);

      // Allocate the vertices vectors
      points = new DenseVector[Dimensions + 1];

      // Create the points vectors
      if (InitialGuess == null)
        points[0] = Vector.Create(Dimensions);
      else
        points[0] = InitialGuess.ToDenseVector();
      
      // Vertex i is a copy of vertex 0 moved by scale[i - 1] along coordinate i - 1. Vertex 0 is
      // moved back along each coordinate in turn, so later vertices copy an already shifted vertex
      // 0.
      for (int i = 1; i < points.Length; i++)
      {
        points[i] = points[0].ToDenseVector();
        points[i][i - 1] += scale[i - 1];
        points[0][i - 1] -= redFac * scale[i - 1];
        functionValues[i] = Evaluate(points[i]);
        v.AddInPlace(points[i]);
      }

      // Vertex 0 is moved once more by the whole scale vector. It is added to v and evaluated only
      // after that final move.
      points[0].SubtractInPlace(scale);
      v.AddInPlace(points[0]);
      functionValues[0] = Evaluate(points[0]);

      // Disable gradient criterion, it is not applicable.
      GradientTest.Enabled = false;

      // Start out by believing that the simplex is similar
      // to a single point of the size of the simplex.
      LastCorrection[0] = 2.0 * SolutionTest.Tolerance * (1.0 + this.Extremum.AbsoluteMax());

      // minIndex is the index of the worst (highest) vertex and maxIndex the best (lowest), which
      // is the reverse of what the names suggest. At the start, vertex 1 is taken as the worst and
      // vertex 0 as the best.
      minIndex = 1;
      maxIndex = 0;
    }

    /// <summary>
    /// This swaps references only. The old vertex object is reused as scratch space for the next
    /// trial point, so no new vector is allocated.
    /// </summary>
    static void Swap(ref DenseVector x, ref DenseVector y)
    {
      var t = x;
      x = y;
      y = t;
    }

    protected override void Iterate()
    {
      // On the first call only the ordering below runs, which sets up the three indexes from the
      // initial values.
      if (IterationsNeeded > 0)
      {
        // Create a reflection point in the searchPoint variable
        v.CopyTo(point);
        // (v - worst) / n is the centroid c of every vertex except the worst one.
        point.SubtractInPlace(points[minIndex]);
        point.MultiplyInPlace(redFac);
        point.CopyTo(searchPoint);
        // searchPoint = (1 - r)c + r*worst. With the default r = -1 this gives 2c - worst, the
        // mirror image of the worst vertex through c.
        searchPoint.MultiplyInPlace(1 - reflectionFactor).AddScaledInPlace(reflectionFactor, points[minIndex]);
        double reflectedValue = Evaluate(searchPoint);

        // The reflected point lies between the best and the second-worst value. It is accepted
        // without trying an expansion or a contraction.
        if (functionValues[maxIndex] <= reflectedValue && reflectedValue < functionValues[highestValueIndex])
        {
          functionValues[minIndex] = reflectedValue;
          v.SubtractInPlace(points[minIndex]).AddInPlace(searchPoint);
          Swap(ref points[minIndex], ref searchPoint);
        }
        else if (reflectedValue < functionValues[maxIndex])
        {
          // Try expansion by moving the reflection point further along the
          // same direction as the reflection took place. If the expansion
          // fails, use the reflection point.
          point.CopyTo(tempPoint);
          // The factor is r*e, which is -2 with the defaults, so the point is 3c - 2*worst, twice
          // as far past c as the reflection.
          tempPoint.MultiplyInPlace(1 - reflectionFactor * expansionFactor).AddScaledInPlace(reflectionFactor * expansionFactor, points[minIndex]);
          double expandedValue = Evaluate(tempPoint);
          if (expandedValue < reflectedValue)
          {
            functionValues[minIndex] = expandedValue;
            v.SubtractInPlace(points[minIndex]).AddInPlace(tempPoint);
            Swap(ref points[minIndex], ref tempPoint);
          }
          else
          {
            functionValues[minIndex] = reflectedValue;
            v.SubtractInPlace(points[minIndex]).AddInPlace(searchPoint);
            Swap(ref points[minIndex], ref searchPoint);
          }
        }
        else
        {
          // We develop contractions in the same manner as the reflection
          // and expansion.
          bool contractionFailed = false;

          // The reflection was no better than the worst vertex, so the code contracts inside,
          // toward the worst vertex: 0.5c + 0.5*worst with the defaults.
          if (reflectedValue >= functionValues[minIndex])
          {
            point.CopyTo(tempPoint);
            tempPoint.MultiplyInPlace(1 - contractionFactor);
            tempPoint.AddScaledInPlace(contractionFactor, points[minIndex]);

            // If the result of the contraction is better than
            // the worst point, place it in the new vertex array.
            double contractedValue = Evaluate(tempPoint);
            if (contractedValue < functionValues[minIndex])
            {
              functionValues[minIndex] = contractedValue;
              v.SubtractInPlace(points[minIndex]).AddInPlace(tempPoint);
              Swap(ref points[minIndex], ref tempPoint);
            }
            else
              contractionFailed = true;
          }
          else
          {
            point.CopyTo(tempPoint);
            // The reflection beat the worst vertex but not the second worst, so the code contracts
            // outside. The factor r*k is -0.5, giving 1.5c - 0.5*worst.
            tempPoint.MultiplyInPlace(1 - reflectionFactor * contractionFactor).AddScaledInPlace(reflectionFactor * contractionFactor, points[minIndex]);

            double contractedValue = Evaluate(tempPoint);
            if (contractedValue < reflectedValue)
            {
              functionValues[minIndex] = contractedValue;
              v.SubtractInPlace(points[minIndex]).AddInPlace(tempPoint);
              Swap(ref points[minIndex], ref tempPoint);
            }
            else
              contractionFailed = true;
          }

          // If the contraction went in the wrong direction, we must do a
          // general shrinking of all points towards the best point.
          if (contractionFailed)
          {
            // v is rebuilt from scratch here, because every vertex except the best one moves
            // toward the best one.
            points[maxIndex].CopyTo(v);
            for (int i = 0; i < points.Length; i++)
            {
              if (i == maxIndex)
                continue;

              points[i].MultiplyInPlace(shrinkageFactor).
                AddScaledInPlace((1 - shrinkageFactor), points[maxIndex]);
              functionValues[i] = Evaluate(points[i]);
              v.AddInPlace(points[i]);
            }
          }
        }
      }

      // Find the points with the lowest and the highest function values
      maxIndex = 0;
      minIndex = 0;
      // -1 means the second-worst index is not set yet. Ties and later indexes win because the
      // tests use <= and >=.
      highestValueIndex = -1;

      for (int i = 1; i < functionValues.Length; i++)
      {
        double functionValue = functionValues[i];
        if (functionValue <= functionValues[maxIndex])
          maxIndex = i;
        // A NaN value always counts as the worst vertex, so the next step replaces it.
        if (functionValue >= functionValues[minIndex] 
          || Elementary.IsNaN(functionValue))
        {
          highestValueIndex = minIndex;
          minIndex = i;
        }
        else if (highestValueIndex == -1)
          highestValueIndex = i;
        else if (functionValue >= functionValues[highestValueIndex])
          highestValueIndex = i;
      }
      points[maxIndex].CopyTo(Extremum);
      points[maxIndex].CopyTo(LastCorrection);
      // The distance from the best to the worst vertex measures the simplex size, which the
      // solution test uses.
      LastCorrection.SubtractInPlace(points[minIndex]);

      if (ExtremumType == ExtremumType.Minimum)
      {
        // The worst value is set first and the best last, so the best is the value left in place.
        // For a maximum, the stored values are negated.
        SetValueAtExtremum(functionValues[minIndex]);
        SetValueAtExtremum(functionValues[maxIndex]);
      }
      else
      {
        SetValueAtExtremum(-functionValues[minIndex]);
        SetValueAtExtremum(-functionValues[maxIndex]);
      }
    }
  }
}

/*
 * Minimizes a function by the quasi-Newton method, keeping an approximation H of the inverse
 * Hessian that is updated by the BFGS or DFP formula. OnInit sets H to the identity and the first
 * direction to the negative gradient. Each later Iterate first updates H from the last step s and
 * the gradient change y. It then sets the direction to -H g and runs a line search along it. State
 * passes between calls in difference and CurrentDirection.
 */
using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization
{
  /// <summary>
  /// Implements the quasi-Newton (variable metric) method for minimization of real functions.
  /// </summary>
  /// <threadsafety static="true" instance="false" />
  public sealed class QuasiNewtonOptimizer : DirectionalOptimizer
  {
    DenseVector difference;
    DenseVector temp;

    internal SymmetricMatrix inverseHessian;
    DenseMatrix denseIdentity;

    QuasiNewtonMethod method;
    int restartIterations = int.MaxValue;

    public QuasiNewtonOptimizer(QuasiNewtonMethod method) : base(true)
    {
      this.method = method;
    }

    public QuasiNewtonOptimizer()
      : this(QuasiNewtonMethod.Bfgs)
    {
    }

    public int RestartIterations
    {
      get { return restartIterations; }
      set
      {
        if (value <= 0)
          throw new ArgumentOutOfRangeException("value");
        restartIterations = value;
      }
    }

    protected override void OnInit()
    {
      base.OnInit();

      int n = Dimensions;
      CurrentDirection = Vector.Create(n);

      // A new symmetric matrix with its diagonal set to 1 is the identity.
      inverseHessian = Matrix.CreateSymmetric(n);
      Vector diagonal = inverseHessian.GetDiagonal();
      diagonal.SetValue(1);

      denseIdentity = DenseMatrix.GetIdentity(n);

      difference = Vector.Create(n);
      temp = Vector.Create(n);

      GradientVector.CopyTo(CurrentDirection);
      CurrentDirection.MultiplyInPlace(-1);
    }

    void RestartAlgorithm()
    {
      if (method == QuasiNewtonMethod.Bfgs)
      {
        Vector columns = denseIdentity.ApplyToColumns((a) => { return a.Norm(); });
        denseIdentity = DenseMatrix.GetIdentity(Dimensions);
      }
      else if (method == QuasiNewtonMethod.Dfp)
      {
        inverseHessian.SetToZero();
        Vector diagonal = inverseHessian.GetDiagonal();
        diagonal.SetValue(1);
      }
    }

    protected override void Iterate()
    {
      double stepSize2, gDiff2, s;

      if (IterationsNeeded > 0) 
      {
        // difference holds the negated previous gradient, so adding the new gradient leaves y =
        // g_new - g_old.
        difference.AddInPlace(GradientVector);
        // CurrentDirection holds the step actually taken, so this is y·s.
        stepSize2 = difference.DotProduct(CurrentDirection);
        double diffSize = difference.Norm();
        // temp = H y, which both update formulas use.
        inverseHessian.AddProductToVector(1, difference, TransposeOperation.None, 0, temp);
        gDiff2 = difference.DotProduct(temp);
        double currentDirectionNorm = CurrentDirection.Norm();
        // When y·s is not above DefaultTolerance*|y|*|s|, for example with zero or negative
        // curvature, H is not updated.
        if (stepSize2 > DefaultTolerance * diffSize * currentDirectionNorm)
        {
          if (method == QuasiNewtonMethod.Bfgs)
            inverseHessian.AddSymmetricOuterProduct(-1 / stepSize2, CurrentDirection, temp)
              .AddOuterProduct((1 + gDiff2 / stepSize2) / stepSize2, CurrentDirection);
          else if (method == QuasiNewtonMethod.Dfp)
            inverseHessian.AddOuterProduct(1 / stepSize2, CurrentDirection)
              .AddOuterProduct(-1 / gDiff2, temp);
        }
        // With beta 0 this overwrites CurrentDirection with -H g.
        inverseHessian.AddProductToVector(-1, GradientVector, TransposeOperation.None, 0, CurrentDirection);
      }

      // The negated gradient stays here so the next call can form y.
      GradientVector.CopyTo(difference);
      difference.MultiplyInPlace(-1);
      
      // Perform line search
      s = DoLineSearch();
      // Scaling by the line-search result turns the direction into the step s used in the next
      // update.
      CurrentDirection.MultiplyInPlace(s);
    }

    public SymmetricMatrix InverseHessian
    {
      get { return inverseHessian; }
    }

    public QuasiNewtonMethod Method
    {
      get { return method; }
      set { method = value; }
    }
  }
}

using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.Generic;
using Extreme.Collections;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        public static void O(int _a0, int _a1, int _a2, Array1D<A> _a3, Array1D<A> _a4, Array2D<A> _a5, Array2D<A> _a6,
            int _a7, Array1D<A> _a8, Array1D<int> _a9, out int _a10)
        {
            _a10 = 0;
            int _i0 = 0, _i8 = 0, _i9 = 0, _i14 = 0, _i16 = 0, _i17 = 0, _i18 = 0, _i19 = 0, _i20 = 0, _i21 = 0, _i22 = 0,
                _i23 = 0, _i24 = 0, _i25 = 0, _i26 = 0, _i27 = 0, _i28 = 0, _i29 = 0, _i30 = 0, _i31 = 0, _i32 = 0, _i33 = 0, _i34 = 0, _i35, _i37 = 0;
            A _r0 = Operations<A>.Zero;
            int _i36 = _a5.LeadingDimension;
            _a10 = 0;
            // Negative codes name the offending argument. _a1 is checked only when _a0 == 1.
            if (!(_a0 >= 0 && !(_a0 > 2))) _a10 = -1;
            else if (!(_a0 != 1 || !(_a1 < Math.Max(0, _a2)))) _a10 = -2;
            else if (!(_a2 >= 0)) _a10 = -3;
            else if (!(_i36 >= Math.Max(1, _a2))) _a10 = -7;
            else if (!(_a7 >= Math.Max(1, _a2))) _a10 = -9;
            if (_a10 != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLAED0", -_a10);
                return;
            }
            // With n=0 there is nothing to compute, and no workspace is touched.
            if (_a2 == 0) return;
            _i33 = GenericLapackRoutines<A>.Ilaenv(9, "DLAED0", " ", 0, 0, 0, 0);
            _a9[0] = _a2;
            _i34 = 0;
            _i35 = 0;
            // Halve every block size until none exceeds the threshold from Z. Each half is written
            // as ceil then floor to slots 2i+1 and 2i, going downward so no size is overwritten
            // before it is read. For example, n=10 with threshold 4 gives [5,5] and then
            // [2,3,2,3]. _i35 counts the levels.
            while (!(_a9[_i34] <= _i33))
            {
                for (_i24 = _i34; !(_i24 < 0); _i24--)
                {
                    _a9[(2 * (_i24 + 1)) - 1] = (_a9[_i24] + 1) / 2;
                    _a9[2 * (_i24 + 1) - 2] = _a9[_i24] / 2;
                }
                _i35++;
                _i34 = (2 * (_i34 + 1)) - 1;
            }
            // Prefix sums turn the sizes into end offsets. For example, [2,3,2,3] becomes
            // [2,5,7,10], and each entry is also the start of the next block.
            for (_i24 = 1; !(_i24 > _i34); _i24++)
            {
                _a9[_i24] = _a9[_i24] + _a9[_i24 - 1];
            }
            _i19 = _i34;
            // Tear the matrix at every block boundary by subtracting |e| from both adjacent
            // diagonal entries. This lets the blocks be solved independently and joined later with
            // a rank-one correction. _i9 is the last row of the left block and _i16 is the first
            // row of the right one.
            for (_i0 = 0; !(_i0 >= _i19); _i0++)
            {
                _i16 = _a9[_i0];
                _i9 = _i16 - 1;
                _a3[_i9] = Operations<A>.Subtract.Invoke(_a3[_i9], Operations<A>.Abs(_a4[_i9]));
                _a3[_i16] = Operations<A>.Subtract.Invoke(_a3[_i16], Operations<A>.Abs(_a4[_i9]));
            }
            _i37 = (4 * _a2) + 3;
            if (!(_a0 == 2))
            {
                // This is the smallest k with 2^k >= n. Rounding in the log or in the conversion
                // can leave k one short, so up to two increments correct it. For example, n=10
                // gives log2 3.32, so k=3; 2^3=8<10, so k becomes 4.
                _r0 = Operations<A>.Divide.Invoke(Operations<A>.Log(Operations<A>.FromInt32.Invoke(_a2)), Operations<A>.Log(Operations<A>.FromInt32.Invoke(2)));
                _i29 = Operations<A>.ToInt32.Invoke(_r0);
                if (!((int)Elementary.Pow(2D, _i29) >= _a2)) _i29++;
                if (!((int)Elementary.Pow(2D, _i29) >= _a2)) _i29++;
                // These are consecutive regions of the integer and real workspaces, used by the
                // merge routine. Their sizes grow with n*k, so _a9 and _a8 must be at least that
                // long.
                _i22 = _i37 + _a2;
                _i21 = _i22 + (_a2 * _i29);
                _i20 = _i21 + (_a2 * _i29);
                _i27 = _i20 + _a2 + 2;
                _i25 = _i27 + (_a2 * _i29);
                _i26 = 0;
                _i30 = _i26 + (2 * _a2 * _i29);
                _i23 = _i30 + (int)Elementary.Pow(_a2, 2) + 1;
                // Starting at -1 also sets the slot before the first subproblem, so each region
                // holds one more entry than there are subproblems.
                for (_i0 = -1; !(_i0 > _i34); _i0++)
                {
                    _a9[_i22 + _i0 + 1] = 1;
                    _a9[_i27 + _i0 + 1] = 1;
                }
                // Stored eigenvector blocks start at offset 1 (1-based), and each later start adds
                // the previous block's size squared.
                _a9[_i20] = 1;
            }
            _i32 = 0;
            // Index -1 stands for the first block, which starts at row 0 and has no preceding end
            // offset.
            for (_i0 = -1; !(_i0 >= _i19); _i0++)
            {
                if (!((_i0 + 1) != 0)) { _i9 = 0; _i8 = _a9[0]; }
                else { _i9 = _a9[_i0]; _i8 = _a9[_i0 + 1] - _i9; }
                if (_a0 == 2)
                {
                    GenericLapackRoutines<A>.V('I', _i8, _a3.From(_i9), _a4.From(_i9), _a5.From(_i9, _i9), _a8, out _a10);
                    // A failure is reported as a positive code, (start+1)*(n+1)+start+size, so the
                    // caller can recover which block failed.
                    if (_a10 != 0) { _a10 = ((_i9 + 1) * (_a2 + 1)) + _i9 + _i8; return; }
                }
                else
                {
                    GenericLapackRoutines<A>.V('I', _i8, _a3.From(_i9), _a4.From(_i9), _a8.AsArray2DFrom(_i30 + _a9[_i20 + _i32] - 1, _i8), _a8, out _a10);
                    if (_a10 != 0) { _a10 = ((_i9 + 1) * (_a2 + 1)) + _i9 + _i8; return; }
                    // With _a0 == 1, the block's local eigenvectors are applied to the matching
                    // columns of _a5, giving full eigenvector columns in _a6.
                    if (_a0 == 1) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, _a1, _i8, _i8, Operations<A>.One,
                        _a5.From(0, _i9), _a8.AsArray2DFrom(_i30 + _a9[_i20 + _i32] - 1, _i8), Operations<A>.Zero, _a6.From(0, _i9));
                    _a9[_i20 + _i32 + 1] = _a9[_i20 + _i32] + (int)Elementary.Pow(_i8, 2);
                    _i32++;
                }
                _i31 = 1;
                // Within each block, the permutation entries restart at 1. The merge step reads
                // them as local indices.
                for (_i24 = _i9; !(_i24 >= _a9[_i0 + 1]); _i24++)
                {
                    _a9[_i37 + _i24] = _i31;
                    _i31 = _i31 + 1;
                }
            }
            _i28 = 1;
            // Each pass merges adjacent pairs of blocks, roughly halving their number until a
            // single block remains. _i28 is the current level, and _i14 counts the merges within
            // it.
            while (!(_i34 + 1 <= 1))
            {
                _i17 = _i34 + -1;
                for (_i0 = -1; !(_i0 >= _i17); _i0 = _i0 + 2)
                {
                    if (!((_i0 + 1) != 0))
                    {
                        _i9 = 0;
                        _i8 = _a9[1];
                        _i18 = _a9[0];
                        _i14 = 0;
                    }
                    else
                    {
                        _i9 = _a9[_i0];
                        _i8 = _a9[_i0 + 2] - _i9;
                        // The split point is taken as half of the combined size. The first pair,
                        // however, uses its exact left size, _a9[0].
                        _i18 = _i8 / 2;
                        _i14 = _i14 + 1;
                    }
                    // _a4 at the split point is the coupling that was removed by tearing, and it
                    // is passed back as the rank-one weight.
                    if (_a0 == 2) GenericLapackRoutines<A>.O(_i8, _a3.From(_i9), _a5.From(_i9, _i9), _a9.From(_i37 + _i9), _a4[_i9 + _i18 - 1], _i18, _a8, _a9.From(_i34 + 1), out _a10);
                    else GenericLapackRoutines<A>.O(_a0, _i8, _a1, _i35, _i28, _i14, _a3.From(_i9), _a6.From(0, _i9), _a9.From(_i37 + _i9), _a4[_i9 + _i18 - 1], _i18, _a8.From(_i30), _a9.From(_i20), _a9.From(_i22),
                        _a9.From(_i21), _a9.From(_i27), _a9.AsArray2DFrom(_i25, 2), _a8.AsArray2DFrom(_i26, 2), _a8.From(_i23), _a9.From(_i34 + 1), out _a10);
                    if (_a10 != 0) { _a10 = ((_i9 + 1) * (_a2 + 1)) + _i9 + _i8; return; }
                    // The merged block ends where the right block ended. Its entry is compacted
                    // into slot (i+1)/2, so the next level sees a list half as long.
                    _a9[(_i0 + 1) / 2] = _a9[_i0 + 2];
                }
                _i34 = ((_i34 + 1) / 2) - 1;
                _i28 = _i28 + 1;
            }
            // The merged eigenvalues come in permuted order. Each branch gathers them through the
            // 1-based permutation into _a8 and then copies them back to _a3.
            if (_a0 == 1)
            {
                for (_i0 = 0; !(_i0 >= _a2); _i0++)
                {
                    _i24 = _a9[_i37 + _i0] - 1;
                    _a8[_i0] = _a3[_i24];
                    // The reordered eigenvector columns move from _a6 back into _a5.
                    CoreImplementations<A>.Blas.Copy(_a1, (ArraySlice<A>)_a6.Column(_i24), (ArraySlice<A>)_a5.Column(_i0));
                }
                CoreImplementations<A>.Blas.Copy(_a2, (ArraySlice<A>)_a8, (ArraySlice<A>)_a3);
            }
            else if (_a0 == 2)
            {
                for (_i0 = 0; !(_i0 >= _a2); _i0++)
                {
                    _i24 = _a9[_i37 + _i0] - 1;
                    _a8[_i0] = _a3[_i24];
                    CoreImplementations<A>.Blas.Copy(_a2, (ArraySlice<A>)_a5.Column(_i24), (ArraySlice<A>)_a8.From(_a2 * (_i0 + 1)));
                }
                CoreImplementations<A>.Blas.Copy(_a2, (ArraySlice<A>)_a8, (ArraySlice<A>)_a3);
                // The reordered eigenvectors were staged in _a8 starting after the first n
                // entries. They are copied back into _a5 here.
                GenericLapackRoutines<A>.V(MatrixTriangle.Both, _a2, _a2, _a8.AsArray2DFrom(_a2, _a2), _a5);
            }
            else
            {
                for (_i0 = 0; !(_i0 >= _a2); _i0++)
                {
                    _i24 = _a9[_i37 + _i0] - 1;
                    _a8[_i0] = _a3[_i24];
                }
                CoreImplementations<A>.Blas.Copy(_a2, (ArraySlice<A>)_a8, (ArraySlice<A>)_a3);
            }
        }

        /// <summary>
        /// This routine reduces _a2 rows or columns of a symmetric matrix and accumulates in _a6
        /// the panel needed for the later rank-2k update. It does nothing when the order _a1 &lt;=
        /// 0.
        /// </summary>
        public static void Z(MatrixTriangle _a0, int _a1, int _a2, Array2D<A> _a5, Array1D<A> _a8, Array1D<A> _a9, Array2D<A> _a6)
        {
            int _i0, _i1;
            A _r0 = Operations<A>.Zero;
            int _i36 = _a5.LeadingDimension;
            int _i38 = _a6.LeadingDimension;
            if (!(_a1 > 0))
            {
                return;
            }
            if (_a0 == MatrixTriangle.Upper)
            {
                // The upper case works on the last _a2 columns, from right to left. _i1 is the
                // matching column of _a6.
                for (_i0 = _a1 - 1; !(_i0 < _a1 - _a2); _i0--)
                {
                    _i1 = _i0 - _a1 + _a2;
                    // First, the column is updated with the reflectors already produced in this
                    // panel, before its own reflector is generated.
                    if (!(_i0 + 1 >= _a1))
                    {
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, _i0 + 1, _a1 - _i0 - 1, Operations<A>.Negate.Invoke(Operations<A>.One), _a5.From(0, _i0 + 1), _a6.RowFrom(_i0, _i1 + 1), Operations<A>.One, (ArraySlice<A>)_a5.Column(_i0));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, _i0 + 1, _a1 - _i0 - 1, Operations<A>.Negate.Invoke(Operations<A>.One), _a6.From(0, _i1 + 1), _a5.RowFrom(_i0, _i0 + 1), Operations<A>.One, (ArraySlice<A>)_a5.Column(_i0));
                    }
                    if (!(_i0 + 1 <= 1))
                    {
                        int _i40 = _i0;
                        // This generates the reflector that zeroes column _i0 above row _i0-1. The
                        // scale factor goes into _a9.
                        GenericLapackRoutines<A>.O(_i40, ref _a5.Values[_a5.GetIndex(_i0 - 1, _i0)], (ArraySlice<A>)_a5.Column(_i0), out _a9.Values[_a9.GetIndex(_i0 - 1)]);
                        // The off-diagonal value is saved in _a8 before being replaced by 1, so
                        // the column can serve directly as the reflector vector.
                        _a8[_i0 - 1] = _a5[_i0 - 1, _i0];
                        _a5[_i0 - 1, _i0] = Operations<A>.One;
                        CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(MatrixTriangle.Upper, _i0, Operations<A>.One, _a5, (ArraySlice<A>)_a5.Column(_i0), Operations<A>.Zero, (ArraySlice<A>) _a6.Column(_i1));
                        if (!(_i0 + 1 >= _a1))
                        {
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, _i0, _a1 - _i0 - 1, Operations<A>.One, _a6.From(0, _i1 + 1), (ArraySlice<A>)_a5.Column(_i0), Operations<A>.Zero, (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i1));
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, _i0, _a1 - _i0 - 1, Operations<A>.Negate.Invoke(Operations<A>.One), _a5.From(0, _i0 + 1), (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i1), Operations<A>.One, (ArraySlice<A>)_a6.Column(_i1));
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, _i0, _a1 - _i0 - 1, Operations<A>.One, _a5.From(0, _i0 + 1), (ArraySlice<A>)_a5.Column(_i0), Operations<A>.Zero,
                                (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i1));
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, _i0, _a1 - _i0 - 1, Operations<A>.Negate.Invoke(Operations<A>.One), _a6.From(0, _i1 + 1), (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i1), Operations<A>.One,
                                (ArraySlice<A>)_a6.Column(_i1));
                        }
                        CoreImplementations<A>.Blas.MultiplyInPlace(_i0, _a9[_i0 - 1], (ArraySlice<A>)_a6.Column(_i1));
                        // Here alpha = -0.5 * tau * (w·v). Adding alpha*v to w makes the later
                        // symmetric rank-2 update exact.
                        _r0 = Operations<A>.Negate.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply
                            .Invoke(Operations<A>.FromDouble.Invoke(0.5), _a9[_i0 - 1]), CoreImplementations<A>.Blas.DotProduct(_i0, (ArraySlice<A>)_a6.Column(_i1), (ArraySlice<A>)_a5.Column(_i0))));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(_i0, _r0, (ArraySlice<A>)_a5.Column(_i0), (ArraySlice<A>)_a6.Column(_i1));
                    }
                }
            }
            else
            {
                // The lower case moves left to right through the first _a2 columns.
                for (_i0 = 0; !(_i0 >= _a2); _i0++)
                {
                    CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, _a1 - _i0, _i0, Operations<A>.Negate.Invoke(Operations<A>.One), _a5.From(_i0, 0), _a6.Row(_i0), Operations<A>.One, (ArraySlice<A>)_a5.ColumnFrom(_i0, _i0));
                    CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, _a1 - _i0, _i0, Operations<A>.Negate.Invoke(Operations<A>.One), _a6.From(_i0, 0), _a5.Row(_i0), Operations<A>.One, (ArraySlice<A>)_a5.ColumnFrom(_i0, _i0));
                    if (!(_i0 + 1 >= _a1))
                    {
                        int _i53 = _a1 - _i0 - 1;
                        // The reflector zeroes rows from min(i+3,n)-1 downward. Near the last rows
                        // that slice is empty.
                        GenericLapackRoutines<A>.O(_i53, ref _a5.Values[_a5.GetIndex(_i0 + 1, _i0)], (ArraySlice<A>)_a5.ColumnFrom(Math.Min(_i0 + 3, _a1) - 1, _i0), out _a9.Values[_a9.GetIndex(_i0)]);
                        _a8[_i0] = _a5[_i0 + 1, _i0];
                        _a5[_i0 + 1, _i0] = Operations<A>.One;
                        CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(MatrixTriangle.Lower, _a1 - _i0 - 1, Operations<A>.One, _a5.From(_i0 + 1, _i0 + 1), (ArraySlice<A>)_a5.ColumnFrom(_i0 + 1, _i0),
                            Operations<A>.Zero, (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i0));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, _a1 - _i0 - 1, _i0, Operations<A>.One, _a6.From(_i0 + 1, 0), (ArraySlice<A>)_a5.ColumnFrom(_i0 + 1, _i0), Operations<A>.Zero, (ArraySlice<A>)_a6.Column(_i0));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, _a1 - _i0 - 1, _i0, Operations<A>.Negate.Invoke(Operations<A>.One), _a5.From(_i0 + 1, 0), (ArraySlice<A>)_a6.Column(_i0), Operations<A>.One, (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i0));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, _a1 - _i0 - 1, _i0, Operations<A>.One, _a5.From(_i0 + 1, 0), (ArraySlice<A>)_a5.ColumnFrom(_i0 + 1, _i0), Operations<A>.Zero,
                            (ArraySlice<A>)_a6.Column(_i0));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, _a1 - _i0 - 1, _i0, Operations<A>.Negate.Invoke(Operations<A>.One), _a6.From(_i0 + 1, 0), (ArraySlice<A>)_a6.Column(_i0), Operations<A>.One,
                            (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i0));
                        CoreImplementations<A>.Blas.MultiplyInPlace(_a1 - _i0 - 1, _a9[_i0], (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i0));
                        _r0 = Operations<A>.Negate.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromDouble.Invoke(0.5), _a9[_i0]),
                            CoreImplementations<A>.Blas.DotProduct(_a1 - _i0 - 1, (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i0), (ArraySlice<A>)_a5.ColumnFrom(_i0 + 1, _i0))));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(_a1 - _i0 - 1, _r0, (ArraySlice<A>)_a5.ColumnFrom(_i0 + 1, _i0), (ArraySlice<A>)_a6.ColumnFrom(_i0 + 1, _i0));
                    }
                }
            }
            return;
        }
    }
}

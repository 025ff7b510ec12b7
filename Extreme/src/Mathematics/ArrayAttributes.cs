using System;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Describes a vector or matrix: how its storage may be used (read-only, owned, checked for
    /// missing values), how it is laid out (transposed, stored triangle, unit diagonal) and its
    /// structure. Values combine with |, &amp; and ~ like flags.
    /// </summary>
    [Serializable]
    public struct ArrayAttributes : IEquatable<ArrayAttributes>
    {
        [Flags]
        private enum Bits
        {
            None = 0,
            ReadOnly = 0x1,
            ReadOnlyElements = 0x2,
            OwnsStorage = 0x4,
            MissingValues = 0x8,
            WriteIndexChecking = 0x10,
            Transposed = 0x20,
            UnitDiagonal = 0x40,
            UpperTriangle = 0x80,
            LowerTriangle = 0x100,
            StoredInUpper = 0x200,
            StoredInLower = 0x400,
            Symmetric = 0x800,
            Hermitian = 0x1000,
            SkewSymmetric = 0x2000,
            Diagonal = 0x4000,
        }

        private readonly Bits bits;

        private ArrayAttributes(Bits bits)
        {
            this.bits = bits;
        }

        /// <summary>
        /// No attributes set.
        /// </summary>
        public static readonly ArrayAttributes None = new ArrayAttributes(Bits.None);
        /// <summary>
        /// A new, writable object that owns its storage.
        /// </summary>
        public static readonly ArrayAttributes Default = new ArrayAttributes(Bits.OwnsStorage);
        /// <summary>
        /// Elements in both triangles: a general matrix.
        /// </summary>
        public static readonly ArrayAttributes Full = new ArrayAttributes(Bits.UpperTriangle | Bits.LowerTriangle);
        public static readonly ArrayAttributes Symmetric = new ArrayAttributes(Bits.Symmetric);
        public static readonly ArrayAttributes Hermitian = new ArrayAttributes(Bits.Hermitian);
        public static readonly ArrayAttributes Diagonal = new ArrayAttributes(Bits.Diagonal);
        public static readonly ArrayAttributes UnitDiagonal = new ArrayAttributes(Bits.UnitDiagonal);
        /// <summary>
        /// The elements are stored in row-major order.
        /// </summary>
        public static readonly ArrayAttributes Transposed = new ArrayAttributes(Bits.Transposed);
        public static readonly ArrayAttributes StoredInUpperTriangle = new ArrayAttributes(Bits.StoredInUpper);
        public static readonly ArrayAttributes HasWriteIndexChecking = new ArrayAttributes(Bits.WriteIndexChecking);

        public bool IsReadOnly { get { return (bits & Bits.ReadOnly) != 0; } }
        /// <summary>
        /// Some elements cannot be written even though the object is not read-only.
        /// </summary>
        public bool HasReadOnlyElements { get { return (bits & Bits.ReadOnlyElements) != 0; } }
        public bool OwnsStorage { get { return (bits & Bits.OwnsStorage) != 0; } }
        public bool CheckForMissingValues { get { return (bits & Bits.MissingValues) != 0; } }
        public bool IsTransposed { get { return (bits & Bits.Transposed) != 0; } }
        public bool IsUnitDiagonal { get { return (bits & Bits.UnitDiagonal) != 0; } }

        /// <summary>
        /// The triangle that holds the stored elements: the storage triangle when one was given,
        /// otherwise the triangle of the structure (Both for a full matrix).
        /// </summary>
        public MatrixTriangle StorageTriangle
        {
            get
            {
                if ((bits & Bits.StoredInUpper) != 0)
                    return MatrixTriangle.Upper;
                if ((bits & Bits.StoredInLower) != 0)
                    return MatrixTriangle.Lower;
                Bits triangle = bits & (Bits.UpperTriangle | Bits.LowerTriangle);
                if (triangle == Bits.UpperTriangle)
                    return MatrixTriangle.Upper;
                if (triangle == Bits.LowerTriangle)
                    return MatrixTriangle.Lower;
                return MatrixTriangle.Both;
            }
        }

        /// <summary>
        /// The structure that these attributes describe; General when none is set.
        /// </summary>
        public MatrixStructure Structure
        {
            get
            {
                if ((bits & Bits.Diagonal) != 0)
                    return MatrixStructure.Diagonal;
                if ((bits & Bits.Symmetric) != 0)
                    return MatrixStructure.Symmetric;
                if ((bits & Bits.Hermitian) != 0)
                    return MatrixStructure.Hermitian;
                if ((bits & Bits.SkewSymmetric) != 0)
                    return MatrixStructure.SkewSymmetric;
                switch (Triangle)
                {
                    case MatrixTriangle.Upper:
                        return MatrixStructure.UpperTriangular;
                    case MatrixTriangle.Lower:
                        return MatrixStructure.LowerTriangular;
                    default:
                        return MatrixStructure.General;
                }
            }
        }

        /// <summary>
        /// The triangle that may hold nonzero elements: Both unless exactly one triangle is set.
        /// </summary>
        public MatrixTriangle Triangle
        {
            get
            {
                Bits triangle = bits & (Bits.UpperTriangle | Bits.LowerTriangle);
                if (triangle == Bits.UpperTriangle)
                    return MatrixTriangle.Upper;
                if (triangle == Bits.LowerTriangle)
                    return MatrixTriangle.Lower;
                return MatrixTriangle.Both;
            }
        }

        public bool IsStoredInUpperTriangle { get { return StorageTriangle == MatrixTriangle.Upper; } }
        public bool IsStoredInLowerTriangle { get { return StorageTriangle == MatrixTriangle.Lower; } }

        /// <summary>
        /// Returns these attributes with missing-value checking turned on or off.
        /// </summary>
        internal ArrayAttributes WithMissingValueCheck(bool checkForMissingValues)
        {
            return new ArrayAttributes(checkForMissingValues ? bits | Bits.MissingValues : bits & ~Bits.MissingValues);
        }

        /// <summary>
        /// Returns the attributes of an object made with the given intent from the storage of an
        /// object with these attributes: a copy owns its storage and is writable; a writable view
        /// shares the storage; a read-only view shares it and cannot be written.
        /// </summary>
        public ArrayAttributes WithIntent(Intent intent)
        {
            Bits result = bits & ~(Bits.ReadOnly | Bits.ReadOnlyElements | Bits.OwnsStorage);
            switch (intent)
            {
                case Intent.Copy:
                    result |= Bits.OwnsStorage;
                    break;
                case Intent.ReadOnly:
                    result |= Bits.ReadOnly;
                    break;
            }
            return new ArrayAttributes(result);
        }

        /// <summary>
        /// Returns the attributes of the transpose: the storage order flips, and the upper and
        /// lower triangles change places.
        /// </summary>
        public ArrayAttributes Transpose()
        {
            Bits result = bits & ~(Bits.Transposed | Bits.UpperTriangle | Bits.LowerTriangle | Bits.StoredInUpper | Bits.StoredInLower);
            result |= (bits & Bits.Transposed) ^ Bits.Transposed;
            if ((bits & Bits.UpperTriangle) != 0) result |= Bits.LowerTriangle;
            if ((bits & Bits.LowerTriangle) != 0) result |= Bits.UpperTriangle;
            if ((bits & Bits.StoredInUpper) != 0) result |= Bits.StoredInLower;
            if ((bits & Bits.StoredInLower) != 0) result |= Bits.StoredInUpper;
            return new ArrayAttributes(result);
        }

        /// <summary>
        /// Returns the attributes of the object seen through the operation: those of the
        /// transpose when the operation transposes, these otherwise.
        /// </summary>
        public ArrayAttributes Transpose(TransposeOperation operation)
        {
            return (operation & TransposeOperation.Transpose) != 0 ? Transpose() : this;
        }

        private static Bits TriangleBits(MatrixTriangle triangle)
        {
            switch (triangle)
            {
                case MatrixTriangle.Upper:
                    return Bits.UpperTriangle;
                case MatrixTriangle.Lower:
                    return Bits.LowerTriangle;
                default:
                    return Bits.UpperTriangle | Bits.LowerTriangle;
            }
        }

        public static ArrayAttributes FromTriangle(MatrixTriangle triangle)
        {
            return new ArrayAttributes(TriangleBits(triangle));
        }

        public static ArrayAttributes FromTriangle(MatrixTriangle triangle, MatrixDiagonal diagonal)
        {
            Bits result = TriangleBits(triangle);
            if (diagonal == MatrixDiagonal.UnitDiagonal)
                result |= Bits.UnitDiagonal;
            return new ArrayAttributes(result);
        }

        public static ArrayAttributes FromTriangle(MatrixTriangle triangle, MatrixDiagonal diagonal, MatrixElementOrder order)
        {
            Bits result = FromTriangle(triangle, diagonal).bits;
            if (order == MatrixElementOrder.RowMajor)
                result |= Bits.Transposed;
            return new ArrayAttributes(result);
        }

        /// <summary>
        /// Only the given triangle is stored.
        /// </summary>
        public static ArrayAttributes StorageFromTriangle(MatrixTriangle triangle)
        {
            switch (triangle)
            {
                case MatrixTriangle.Upper:
                    return new ArrayAttributes(Bits.StoredInUpper);
                case MatrixTriangle.Lower:
                    return new ArrayAttributes(Bits.StoredInLower);
                default:
                    return None;
            }
        }

        public static ArrayAttributes FromStructure(MatrixStructure structure)
        {
            switch (structure)
            {
                case MatrixStructure.Symmetric:
                    return Symmetric;
                case MatrixStructure.Hermitian:
                    return Hermitian;
                case MatrixStructure.SkewSymmetric:
                    return new ArrayAttributes(Bits.SkewSymmetric);
                case MatrixStructure.UpperTriangular:
                    return FromTriangle(MatrixTriangle.Upper);
                case MatrixStructure.LowerTriangular:
                    return FromTriangle(MatrixTriangle.Lower);
                case MatrixStructure.Diagonal:
                    return Diagonal;
                default:
                    return Full;
            }
        }

        public static ArrayAttributes From(MatrixStructure structure)
        {
            return FromStructure(structure);
        }

        public static ArrayAttributes From(MatrixTriangle triangle, MatrixDiagonal diagonal)
        {
            return FromTriangle(triangle, diagonal);
        }

        public static ArrayAttributes Create(MatrixStructure structure)
        {
            return FromStructure(structure);
        }

        public static ArrayAttributes Create(MatrixTriangle triangle)
        {
            return FromTriangle(triangle);
        }

        public static ArrayAttributes Create(MatrixTriangle triangle, MatrixDiagonal diagonal)
        {
            return FromTriangle(triangle, diagonal);
        }

        public static ArrayAttributes Create(MatrixTriangle triangle, MatrixDiagonal diagonal, MatrixElementOrder order)
        {
            return FromTriangle(triangle, diagonal, order);
        }

        public static ArrayAttributes operator |(ArrayAttributes left, ArrayAttributes right)
        {
            return new ArrayAttributes(left.bits | right.bits);
        }

        public static ArrayAttributes operator &(ArrayAttributes left, ArrayAttributes right)
        {
            return new ArrayAttributes(left.bits & right.bits);
        }

        public static ArrayAttributes operator ~(ArrayAttributes attributes)
        {
            return new ArrayAttributes(~attributes.bits);
        }

        public static bool operator ==(ArrayAttributes left, ArrayAttributes right)
        {
            return left.bits == right.bits;
        }

        public static bool operator !=(ArrayAttributes left, ArrayAttributes right)
        {
            return left.bits != right.bits;
        }

        public bool Equals(ArrayAttributes other)
        {
            return bits == other.bits;
        }

        public override bool Equals(object obj)
        {
            return obj is ArrayAttributes && Equals((ArrayAttributes)obj);
        }

        public override int GetHashCode()
        {
            return (int)bits;
        }
    }
}

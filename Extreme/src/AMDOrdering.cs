/*
 * Computes a fill-reducing column ordering for a sparse matrix stored as compressed columns
 * (Colamd). It also computes a symmetric ordering (Symamd) by turning each upper off-diagonal
 * entry into a two-entry row of a new matrix and ordering that matrix's columns. Colamd copies the
 * pattern into row form inside A, drops dense and empty rows and columns, and fills score-indexed
 * degree lists. It then keeps eliminating a lowest-score column, merging identical columns into
 * supercolumns and compacting A when free space runs short. Merged columns are finally placed
 * beside their supercolumn and the permutation is written into p, which, like A, serves as
 * workspace.
 */
using System;
namespace Extreme
{
    /// <summary>
    /// Each Colamd call replaces the field arrays below, so one instance can run only one ordering
    /// at a time; two concurrent calls would overwrite each other's arrays.
    /// </summary>
    internal class AMDOrdering
    {
        private const bool FalseValue = false;
        private const bool TrueValue = true;
        /// <summary>
        /// Knob and stats arrays are cleared or filled up to index 19, so callers must pass at
        /// least 20 elements for each.
        /// </summary>
        private const int KnobCount = 20;
        private const int StatsCount = 20;
        /// <summary>
        /// Stats slots that the methods below write by literal number: 0 and 1 count ignored rows
        /// and columns, 2 counts compactions of A, 3 holds the status, and 4 to 6 hold details such
        /// as the column, row and count of unsorted or duplicate entries.
        /// </summary>
        private const int DenseRowIndex = 0;
        private const int DenseColumnIndex = 1;
        private const int DefragCountIndex = 2;
        private const int StatusIndex = 3;
        private const int Info1Index = 4;
        private const int Info2Index = 5;
        private const int Info3Index = 6;
        /// <summary>
        /// Status values stored in stats slot 3. Symamd and Colamd set 0, 1 (entries unsorted or
        /// duplicated but still usable), -6 and -999 themselves; other invalid input raises an
        /// exception instead, and PrintReport prints a message for every listed code.
        /// </summary>
        private const int StatusOk = 0;
        private const int StatusOkButJumbled = 1;
        private const int ErrorANotPresent = -1;
        private const int ErrorPNotPresent = -2;
        private const int ErrorRowCountNegative = -3;
        private const int ErrorColumnCountNegative = -4;
        private const int ErrorNonzeroCountNegative = -5;
        private const int ErrorP0Nonzero = -6;
        private const int ErrorATooSmall = -7;
        private const int ErrorColumnLengthNegative = -8;
        private const int ErrorRowIndexOutOfBounds = -9;
        private const int ErrorOutOfMemory = -10;
        private const int ErrorInternal = -999;
        /// <summary>
        /// Liveness encoding used by the helpers below: a row is live while its mark is 0 or more
        /// and is killed with -1. A column is dead once its start is negative, -1 for a principal
        /// column and -2 for one merged into a supercolumn.
        /// </summary>
        private const int Empty = -1;
        private const int Alive = 0;
        private const int Dead = -1;
        private const int DeadPrincipal = -1;
        private const int DeadNonPrincipal = -2;
        /// <summary>
        /// Per-column state, indexed by column. Start and length locate the column's row list
        /// inside A, and thickness is how many original columns it stands for. Parent links a
        /// merged column to its supercolumn, score is its approximate degree, and order is its
        /// elimination position. The head-hash, hash and previous slots serve the hash buckets and
        /// the doubly linked degree lists, and the next slots link those lists. Several of these
        /// fields share one array, as set up in Colamd.
        /// </summary>
        private int[] columnStart;
        private int[] columnLength;
        private int[] columnThickness;
        private int[] columnParent;
        private int[] columnScore;
        private int[] columnOrder;
        private int[] columnHeadHash;
        private int[] columnHash;
        private int[] columnPrevious;
        private int[] columnDegreeNext;
        private int[] columnHashNext;
        /// <summary>
        /// Per-row state, indexed by row. Start and length locate the row's column list inside A,
        /// and degree is the summed thickness of its live columns. Pointer is a write cursor used
        /// only while building row form. Mark holds liveness plus the tag-offset set difference,
        /// and first column is a value saved during compaction. Degree and pointer share one array,
        /// as do mark and first column.
        /// </summary>
        private int[] rowStart;
        private int[] rowLength;
        private int[] rowDegree;
        private int[] rowPointer;
        private int[] rowMark;
        private int[] rowFirstColumn;
        /// <summary>
        /// Equals the bitwise complement ~a, so 0 maps to -1 and 3 to -4. Every nonnegative row
        /// index becomes negative, and applying it twice restores the index; GarbageCollect relies
        /// on this to tag row starts.
        /// </summary>
        private int OnesComplement(int a)
        {
            return -a - 1;
        }
        /// <summary>
        /// Dead means a negative mark; live marks double as tag values in FindOrdering.
        /// </summary>
        private bool RowIsDead(int row)
        {
            return this.RowMarkIsDead(rowMark[row]);
        }
        private bool RowMarkIsDead(int mark)
        {
            return mark < 0;
        }
        private bool RowIsAlive(int row)
        {
            return rowMark[row] >= 0;
        }
        /// <summary>
        /// A negative start marks a dead column, so the start field doubles as liveness until the
        /// column is eliminated or merged.
        /// </summary>
        private bool ColumnIsDead(int column)
        {
            return columnStart[column] < 0;
        }
        private bool ColumnIsAlive(int column)
        {
            return columnStart[column] >= 0;
        }
        /// <summary>
        /// Only -1 is principal; merged columns hold -2, which lets OrderChildren find the
        /// supercolumn at the end of a parent chain.
        /// </summary>
        private bool ColumnIsDeadPrincipal(int column)
        {
            return columnStart[column] == -1;
        }
        private void KillRow(int row)
        {
            rowMark[row] = -1;
        }
        private void KillPrincipalColumn(int column)
        {
            columnStart[column] = -1;
        }
        private void KillNonPrincipalColumn(int column)
        {
            columnStart[column] = -2;
        }
        /// <summary>
        /// Passes the format straight to Console.WriteLine with args as composite-format arguments.
        /// </summary>
        private static void Print(string format, params object[] args)
        {
            Console.WriteLine(format, args);
        }
        /// <summary>
        /// Returns the index unchanged, so reported row and column numbers stay zero-based.
        /// </summary>
        private static int ToIndex(int a)
        {
            return a;
        }
        /// <summary>
        /// The Trace and Assert helpers have empty bodies, so their messages and checks have no
        /// effect at run time, although their arguments are still evaluated.
        /// </summary>
        private static void Trace0(params object[] a)
        {
        }
        private static void Trace1(params object[] a)
        {
        }
        private static void Trace2(params object[] a)
        {
        }
        private static void Trace3(params object[] a)
        {
        }
        private static void Trace4(params object[] a)
        {
        }
        private static void Assert(object a)
        {
        }
        /// <summary>
        /// Does nothing for a null array; otherwise zeroes 20 slots and sets both dense thresholds
        /// to 0.5. InitializeScoring treats knobs[0] as a fraction of the column count for dense
        /// rows and knobs[1] as a fraction of the row count for dense columns.
        /// </summary>
        private void SetDefaultKnobs(double[] knobs)
        {
            if (knobs == null)
            {
                return;
            }
            for (int i = 0; i < 20; i++)
            {
                knobs[i] = 0.0;
            }
            knobs[0] = 0.5;
            knobs[1] = 0.5;
        }
        /// <summary>
        /// Orders a symmetric n-by-n pattern given as compressed columns in p and A, reading only
        /// entries above the diagonal. perm needs n+1 slots, because it first holds the column
        /// pointers of the built matrix M and then receives the ordering. Returns false with a
        /// status in stats for a missing stats array, a nonzero p[0] or an internal failure; other
        /// bad input throws.
        /// </summary>
        public bool Symamd(int n, int[] A, int[] p, int[] perm, double[] knobs, int[] stats)
        {
            // Without stats there is nowhere to report a status, so this is the only failure that
            // leaves stats untouched.
            if (stats == null)
            {
                AMDOrdering.Trace0("symamd: stats not present\n");
                return false;
            }
            for (int j = 0; j < 20; j++)
            {
                stats[j] = 0;
            }
            // Status starts as OK with info slots 4 and 5 at -1, so a clean run leaves no stale
            // column or row numbers.
            stats[3] = 0;
            stats[4] = -1;
            stats[5] = -1;
            if (A == null)
            {
                throw new ArgumentNullException("A");
            }
            if (p == null)
            {
                throw new ArgumentNullException("p");
            }
            if (n < 0)
            {
                throw new ArgumentOutOfRangeException("n");
            }
            // A nonzero first pointer is reported through stats (status -6, with the value in slot
            // 4) rather than thrown.
            if (p[0] != 0)
            {
                stats[3] = -6;
                stats[4] = p[0];
                AMDOrdering.Trace0("symamd: p[0] not zero %d\n", p[0]);
                return false;
            }
            // Substitutes defaults of 0.5 for both thresholds; only knobs[0] is read later, to
            // scale M's dense-column threshold.
            if (knobs == null)
            {
                double[] defaultKnobs = new double[20];
                this.SetDefaultKnobs(defaultKnobs);
                knobs = defaultKnobs;
            }
            // Checked arithmetic turns any overflow in the counts or in the size of M into an
            // OverflowException instead of a wrapped negative length.
            checked
            {
                // count[j] will hold how many distinct off-diagonal upper entries touch index j.
                // mark[row] remembers the last column in which row was seen, so that duplicates
                // inside one column are counted once.
                int[] count = new int[n + 1];
                int[] mark = new int[n + 1];
                stats[6] = 0;
                for (int j = 0; j < n; j++)
                {
                    mark[j] = -1;
                }
                int row;
                for (int col = 0; col < n; col++)
                {
                    // Tracks the previous row in this column; any row not strictly greater than it
                    // means the column is unsorted.
                    int lastRow = -1;
                    int length = p[col + 1] - p[col];
                    if (length < 0)
                    {
                        throw new ArgumentException(string.Format("Column {0} has a negative length.", col), "p");
                    }
                    int position = p[col];
                    while (position < p[col + 1])
                    {
                        row = A[position];
                        if (row < 0 || row >= n)
                        {
                            throw new ArgumentException("Row out of range.", "A");
                        }
                        // An out-of-order or repeated row sets status 1 and records the last
                        // offending column and row plus a running count. The matrix is still
                        // processed.
                        if (row <= lastRow || mark[row] == col)
                        {
                            stats[3] = 1;
                            stats[4] = col;
                            stats[5] = row;
                            stats[6]++;
                            AMDOrdering.Trace1("symamd: row %d col %d unsorted/duplicate\n", row, col);
                        }
                        // Only entries strictly above the diagonal, each counted once per column,
                        // become rows of M. Each such entry adds one to both its row's and its
                        // column's degree.
                        if (row < col && mark[row] != col)
                        {
                            count[row]++;
                            count[col]++;
                        }
                        mark[row] = col;
                        lastRow = row;
                        position++;
                    }
                }
                // Without unsorted or duplicate entries the second pass needs no duplicate check,
                // so the mark array is dropped.
                if (stats[3] == 0)
                {
                    mark = null;
                }
                // perm becomes the prefix sum of counts, giving M's column pointers. For example,
                // counts [1,2,1] give perm [0,1,3,4].
                perm[0] = 0;
                for (int col = 1; col <= n; col++)
                {
                    perm[col] = perm[col - 1] + count[col - 1];
                }
                // count now holds each column's write cursor, starting at its pointer, so the fill
                // loops can append with count[j]++.
                for (int col = 0; col < n; col++)
                {
                    count[col] = perm[col];
                }
                // Each upper entry was counted twice, once for its row and once for its column, so
                // M has nonzeroCount/2 rows with two entries each.
                int nonzeroCount = perm[n];
                int rowCountM = nonzeroCount / 2;
                // Workspace size for M, covering its column form plus the row form and elimination
                // space Colamd builds in the same array. Worked example: n=3 and 4 entries give 2
                // rows and 8+15+8+3+0 = 34 slots.
                int lengthM = 2 * nonzeroCount + 5 * n + 4 * rowCountM + n + nonzeroCount / 5;
                int[] M = new int[lengthM];
                AMDOrdering.Trace0("symamd: M is %d-by-%d with %d entries, Mlen = %d\n", rowCountM, n, nonzeroCount, lengthM);
                // Entry (row,col) with row<col becomes M row number index, placed in M's columns
                // row and col. With columns {0},{0,1},{1,2}, M ends up with columns {0},{0,1},{1}.
                int index = 0;
                if (stats[3] == 0)
                {
                    for (int col = 0; col < n; col++)
                    {
                        AMDOrdering.Assert(p[col + 1] - p[col] >= 0);
                        int position = p[col];
                        while (position < p[col + 1])
                        {
                            row = A[position];
                            AMDOrdering.Assert(row >= 0 && row < n);
                            if (row < col)
                            {
                                M[count[row]++] = index;
                                M[count[col]++] = index;
                                index++;
                            }
                            position++;
                        }
                    }
                }
                else
                {
                    AMDOrdering.Trace0("symamd: Duplicates in A.\n");
                    // Resets marks so each repeated off-diagonal entry produces only one row of M,
                    // matching the deduplicated counts from the first pass.
                    for (int col = 0; col < n; col++)
                    {
                        mark[col] = -1;
                    }
                    for (int col = 0; col < n; col++)
                    {
                        AMDOrdering.Assert(p[col + 1] - p[col] >= 0);
                        int position = p[col];
                        while (position < p[col + 1])
                        {
                            row = A[position];
                            AMDOrdering.Assert(row >= 0 && row < n);
                            if (row < col && mark[row] != col)
                            {
                                M[count[row]++] = index;
                                M[count[col]++] = index;
                                index++;
                                mark[row] = col;
                            }
                            position++;
                        }
                    }
                    mark = null;
                }
                count = null;
                AMDOrdering.Assert(index == rowCountM);
                // Works on a copy, so the caller's knobs keep their values.
                double[] columnKnobs = (double[])knobs.Clone();
                // A row fraction of 1.0 makes the dense-row threshold equal M's column count;
                // since every M row has two entries, none is ever dropped as dense.
                columnKnobs[0] = 1.0;
                // The column threshold is rescaled so that, after Colamd multiplies it by M's row
                // count, it equals knobs[0]·n. Example: knobs[0]=0.5, n=10 and 40 rows give 0.125,
                // and 0.125·40 = 5 entries. When n is at least the row count the fraction is 1.0,
                // so no M column is dense.
                if (rowCountM == 0 || n >= rowCountM)
                {
                    columnKnobs[1] = 1.0;
                }
                else
                {
                    columnKnobs[1] = knobs[0] * (double)n / (double)rowCountM;
                }
                AMDOrdering.Trace0("symamd: dense col knob for M: %g\n", columnKnobs[1]);
                int[] columnStats = new int[20];
                // With no off-diagonal entries there is nothing to order, so the identity
                // permutation is returned.
                if (rowCountM == 0)
                {
                    for (int col = 0; col < n; col++)
                    {
                        perm[col] = col;
                    }
                }
                else
                {
                    // perm goes in as M's column pointers and comes back as the ordering. A false
                    // result is recorded as status -999.
                    if (!this.Colamd(rowCountM, n, lengthM, M, perm, columnKnobs, columnStats))
                    {
                        stats[3] = -999;
                        M = null;
                        AMDOrdering.Trace0("symamd: internal error!\n");
                        return false;
                    }
                }
                // Each column of M stands for both a row and a column of the symmetric matrix, so
                // M's dense-or-empty column count fills both ignored-count slots.
                stats[0] = columnStats[1];
                stats[1] = columnStats[1];
                stats[2] = columnStats[2];
                M = null;
                AMDOrdering.Trace0("symamd: done.\n");
                return true;
            }
        }
        /// <summary>
        /// Orders the columns of a rowCount-by-columnCount pattern whose row indices are in A, with
        /// column pointers in p (columnCount+1 entries, p[0] zero). A is rewritten as workspace, so
        /// aLength must leave room beyond the pattern for its row form and for pivot rows. p is
        /// reused as the heads of the degree and hash lists and ends holding the permutation: p[k]
        /// is the column placed k-th.
        /// </summary>
        public bool Colamd(int rowCount, int columnCount, int aLength, int[] A, int[] p, double[] knobs, int[] stats)
        {
            if (stats == null)
            {
                AMDOrdering.Trace0("colamd: stats not present\n");
                return false;
            }
            for (int j = 0; j < 20; j++)
            {
                stats[j] = 0;
            }
            stats[3] = 0;
            stats[4] = -1;
            stats[5] = -1;
            if (A == null)
            {
                throw new ArgumentNullException("A");
            }
            if (p == null)
            {
                throw new ArgumentNullException("p");
            }
            if (rowCount < 0)
            {
                throw new ArgumentOutOfRangeException("rowCount");
            }
            if (columnCount < 0)
            {
                throw new ArgumentOutOfRangeException("columnCount");
            }
            // The total entry count sets where free space in A begins, after the column form and
            // its row form.
            int nonzeroCount = p[columnCount];
            if (p[0] != 0)
            {
                throw new ArgumentException("First entry is not zero.", "p");
            }
            if (knobs == null)
            {
                double[] defaultKnobs = new double[20];
                this.SetDefaultKnobs(defaultKnobs);
                knobs = defaultKnobs;
            }
            // Pairs of fields share one array, and each slot holds whichever meaning applies at
            // that stage of a column's life. Thickness gives way to parent once a column is
            // merged, and score gives way to order once it is eliminated. FindOrdering reads a
            // pivot's score before writing its order.
            this.columnStart = new int[columnCount];
            this.columnLength = new int[columnCount];
            // Hash and head-hash are written only for columns outside the degree lists; for a
            // degree-list head, head-hash reuses the previous slot, which is -1 there, and
            // DetectSuperColumns puts -1 back.
            this.columnThickness = this.columnParent = new int[columnCount];
            this.columnScore = this.columnOrder = new int[columnCount];
            this.columnHeadHash = this.columnHash = this.columnPrevious = new int[columnCount];
            this.columnDegreeNext = this.columnHashNext = new int[columnCount];
            this.rowStart = new int[rowCount];
            this.rowLength = new int[rowCount];
            // The pointer is needed only while the row form is built, so BuildRowForm overwrites
            // it with the degree once that is done.
            this.rowDegree = this.rowPointer = new int[rowCount];
            this.rowMark = this.rowFirstColumn = new int[rowCount];
            // BuildRowForm either returns true or throws on a negative column length, so this
            // branch only reports its result.
            if (!this.BuildRowForm(rowCount, columnCount, A, p, stats))
            {
                AMDOrdering.Trace0("colamd: Matrix invalid\n");
                return false;
            }
            int rowCount2;
            int columnCount2;
            int maxDegree;
            // The two counts are the rows and columns still live after dense and empty ones are
            // dropped; maxDegree seeds the tag step in FindOrdering.
            this.InitializeScoring(rowCount, columnCount, A, p, knobs, out rowCount2, out columnCount2, out maxDegree);
            // Free space starts at 2·nonzeroCount, past the column form in [0,nnz) and the row
            // form that begins at p[columnCount].
            int garbageCount = this.FindOrdering(rowCount, columnCount, aLength, A, p, columnCount2, maxDegree, 2 * nonzeroCount);
            this.OrderChildren(columnCount, p);
            // Rows and columns dropped before elimination are reported as ignored; the compaction
            // count comes from FindOrdering.
            stats[0] = rowCount - rowCount2;
            stats[1] = columnCount - columnCount2;
            stats[2] = garbageCount;
            AMDOrdering.Trace0("colamd: done.\n");
            return true;
        }
        /// <summary>
        /// Fills the column fields from p, counts distinct entries per row and writes each row's
        /// column list into A starting at p[columnCount]. If entries were unsorted or repeated, it
        /// also rewrites the column form in sorted, duplicate-free order. Afterwards every row and
        /// column length counts distinct entries only.
        /// </summary>
        private bool BuildRowForm(int rowCount, int columnCount, int[] A, int[] p, int[] stats)
        {
            checked
            {
                for (int col = 0; col < columnCount; col++)
                {
                    this.columnStart[col] = p[col];
                    this.columnLength[col] = p[col + 1] - p[col];
                    if (this.columnLength[col] < 0)
                    {
                        throw new ArgumentException(string.Format("Column {0} has length less than zero.", col), "p");
                    }
                    // Each column starts as a single original column, with no score and unlinked
                    // from the degree lists.
                    this.columnThickness[col] = 1;
                    this.columnScore[col] = 0;
                    this.columnPrevious[col] = -1;
                    this.columnDegreeNext[col] = -1;
                }
                // Marks start at -1, so the first sighting of a row in any column (which is at
                // least 0) is never taken for a repeat.
                stats[6] = 0;
                for (int row = 0; row < rowCount; row++)
                {
                    this.rowLength[row] = 0;
                    this.rowMark[row] = -1;
                }
                for (int col = 0; col < columnCount; col++)
                {
                    int lastRow = -1;
                    int cp = p[col];
                    int cpEnd = p[col + 1];
                    while (cp < cpEnd)
                    {
                        int row = A[cp++];
                        // Worked example: column 0 with rows {2,0,0}. Row 0 after 2 is out of
                        // order and sets status 1; the second 0 matches rowMark[0]==0 and is a
                        // duplicate.
                        if (row <= lastRow || this.rowMark[row] == col)
                        {
                            stats[3] = 1;
                            stats[4] = col;
                            stats[5] = row;
                            stats[6]++;
                            AMDOrdering.Trace1("colamd: row %d col %d unsorted/duplicate\n", row, col);
                        }
                        // A repeat within the same column is dropped from the column length rather
                        // than counted again for the row, so the second 0 in {2,0,0} brings the
                        // length from 3 to 2.
                        if (this.rowMark[row] != col)
                        {
                            this.rowLength[row]++;
                        }
                        else
                        {
                            this.columnLength[col]--;
                        }
                        this.rowMark[row] = col;
                        lastRow = row;
                    }
                }
                // Rows are laid out back to back right after the column form, and the pointers
                // serve as append cursors.
                this.rowStart[0] = p[columnCount];
                this.rowPointer[0] = this.rowStart[0];
                this.rowMark[0] = -1;
                for (int row = 1; row < rowCount; row++)
                {
                    this.rowStart[row] = this.rowStart[row - 1] + this.rowLength[row - 1];
                    this.rowPointer[row] = this.rowStart[row];
                    this.rowMark[row] = -1;
                }
                // With repeats present, the mark ensures each row receives each column only once.
                if (stats[3] == 1)
                {
                    for (int col = 0; col < columnCount; col++)
                    {
                        int cp = p[col];
                        int cpEnd = p[col + 1];
                        while (cp < cpEnd)
                        {
                            int row = A[cp++];
                            if (this.rowMark[row] != col)
                            {
                                A[this.rowPointer[row]++] = col;
                                this.rowMark[row] = col;
                            }
                        }
                    }
                }
                else
                {
                    // Without repeats every entry is written directly into its row's next slot.
                    for (int col = 0; col < columnCount; col++)
                    {
                        int cp = p[col];
                        int cpEnd = p[col + 1];
                        while (cp < cpEnd)
                        {
                            A[this.rowPointer[A[cp++]]++] = col;
                        }
                    }
                }
                // Marks become 0, the live value that ClearMark also uses. The degree starts as
                // the row length and overwrites the pointer in their shared array.
                for (int row = 0; row < rowCount; row++)
                {
                    this.rowMark[row] = 0;
                    this.rowDegree[row] = this.rowLength[row];
                }
                // Rebuilds the column form at the front of A by scanning rows in ascending order,
                // so each column's rows come out sorted and without repeats. The column lengths
                // were already reduced for duplicates, so the new starts pack tightly.
                if (stats[3] == 1)
                {
                    AMDOrdering.Trace0("colamd: reconstructing column form, matrix jumbled\n");
                    // p doubles as a per-column write cursor here; its values are no longer needed
                    // as pointers because the starts were copied first.
                    this.columnStart[0] = 0;
                    p[0] = this.columnStart[0];
                    for (int col = 1; col < columnCount; col++)
                    {
                        this.columnStart[col] = this.columnStart[col - 1] + this.columnLength[col - 1];
                        p[col] = this.columnStart[col];
                    }
                    for (int row = 0; row < rowCount; row++)
                    {
                        int rp = this.rowStart[row];
                        int rpEnd = rp + this.rowLength[row];
                        while (rp < rpEnd)
                        {
                            A[p[A[rp++]]++] = row;
                        }
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Drops columns with no entries, then columns with more than the dense threshold of
        /// entries, ordering both at the end of the permutation. It then drops rows that are dense
        /// or left with no live columns and scores each remaining column. Columns left with no live
        /// rows are dropped too, and the rest are linked into degree lists indexed by score through
        /// head. The output counts are the surviving rows and columns and the largest live row
        /// degree.
        /// </summary>
        private void InitializeScoring(int rowCount, int columnCount, int[] A, int[] head, double[] knobs, out int rowCount2, out int columnCount2, out int maxDegree)
        {
            // Thresholds are clamped to [0, count]. With knobs[0]=0.5 and 10 columns, rows with
            // more than 5 live columns are dense; negative knobs give 0, so any row with entries
            // counts as dense.
            int denseRowCount = Math.Max(0, (int)Math.Min(knobs[0] * (double)columnCount, (double)columnCount));
            int denseColumnCount = Math.Max(0, (int)Math.Min(knobs[1] * (double)rowCount, (double)rowCount));
            AMDOrdering.Trace1("colamd: densecount: %d %d\n", denseRowCount, denseColumnCount);
            int maxDeg = 0;
            int nCol2 = columnCount;
            int nRow2 = rowCount;
            // Dropped columns take positions counting down from the end. Scanning from the highest
            // index, empty columns 7 and 3 among 10 get positions 9 and 8.
            for (int c = columnCount - 1; c >= 0; c--)
            {
                if (this.columnLength[c] == 0)
                {
                    this.columnOrder[c] = --nCol2;
                    this.KillPrincipalColumn(c);
                }
            }
            AMDOrdering.Trace1("colamd: null columns killed: %d\n", columnCount - nCol2);
            // A column is dense if its entry count exceeds the dense-column threshold.
            for (int c = columnCount - 1; c >= 0; c--)
            {
                if (!this.ColumnIsDead(c))
                {
                    if (this.columnLength[c] > denseColumnCount)
                    {
                        this.columnOrder[c] = --nCol2;
                        int cp = this.columnStart[c];
                        int cpEnd = cp + this.columnLength[c];
                        while (cp < cpEnd)
                        {
                            // Removing a dense column lowers the degree of each of its rows, so
                            // the row-dense test below counts only the remaining columns.
                            this.rowDegree[A[cp++]]--;
                        }
                        this.KillPrincipalColumn(c);
                    }
                }
            }
            AMDOrdering.Trace1("colamd: Dense and null columns killed: %d\n", columnCount - nCol2);
            // A row is dropped if it is too dense or has no columns left; the largest surviving
            // degree is kept as maxDegree.
            for (int r = 0; r < rowCount; r++)
            {
                int degree = this.rowDegree[r];
                AMDOrdering.Assert(degree >= 0 && degree <= columnCount);
                if (degree > denseRowCount || degree == 0)
                {
                    this.KillRow(r);
                    nRow2--;
                }
                else
                {
                    maxDeg = Math.Max(maxDeg, degree);
                }
            }
            AMDOrdering.Trace1("colamd: Dense and null rows killed: %d\n", rowCount - nRow2);
            // Compacts each live column to its live rows and scores it as the sum of (row degree -
            // 1), capped at columnCount. Rows with degrees 3 and 4 give a score of 2+3 = 5.
            for (int c = columnCount - 1; c >= 0; c--)
            {
                if (!this.ColumnIsDead(c))
                {
                    int score = 0;
                    int cp = this.columnStart[c];
                    int newCp = cp;
                    int cpEnd = cp + this.columnLength[c];
                    while (cp < cpEnd)
                    {
                        int row = A[cp++];
                        if (!this.RowIsDead(row))
                        {
                            A[newCp++] = row;
                            score += this.rowDegree[row] - 1;
                            score = Math.Min(score, columnCount);
                        }
                    }
                    int length = newCp - this.columnStart[c];
                    // A column that lost all its rows is ordered at the end like an empty one.
                    if (length == 0)
                    {
                        AMDOrdering.Trace2("Newly null killed: %d\n", c);
                        this.columnOrder[c] = --nCol2;
                        this.KillPrincipalColumn(c);
                    }
                    else
                    {
                        AMDOrdering.Assert(score >= 0);
                        AMDOrdering.Assert(score <= columnCount);
                        this.columnLength[c] = length;
                        this.columnScore[c] = score;
                    }
                }
            }
            AMDOrdering.Trace1("colamd: Dense, null, and newly-null columns killed: %d\n", columnCount - nCol2);
            // head needs columnCount+1 slots because scores range from 0 to columnCount.
            for (int c = 0; c <= columnCount; c++)
            {
                head[c] = -1;
            }
            int minScore = columnCount;
            // Each column is pushed onto the front of its score list; scanning from the highest
            // index leaves each list in ascending column order from the head.
            for (int c = columnCount - 1; c >= 0; c--)
            {
                if (this.ColumnIsAlive(c))
                {
                    AMDOrdering.Trace4("place %d score %d minscore %d ncol %d\n", c, this.columnScore[c], minScore, columnCount);
                    int score = this.columnScore[c];
                    AMDOrdering.Assert(minScore >= 0);
                    AMDOrdering.Assert(minScore <= columnCount);
                    AMDOrdering.Assert(score >= 0);
                    AMDOrdering.Assert(score <= columnCount);
                    AMDOrdering.Assert(head[score] >= -1);
                    int nextColumn = head[score];
                    this.columnPrevious[c] = -1;
                    this.columnDegreeNext[c] = nextColumn;
                    if (nextColumn != -1)
                    {
                        this.columnPrevious[nextColumn] = c;
                    }
                    head[score] = c;
                    minScore = Math.Min(minScore, score);
                }
            }
            columnCount2 = nCol2;
            rowCount2 = nRow2;
            maxDegree = maxDeg;
        }
        /// <summary>
        /// Main elimination loop. Each step takes a lowest-score column as pivot and builds the
        /// pivot row, the union of the live columns of its live rows, in free space at the end of
        /// A. It kills the pivot column's rows and computes how many columns each touched row has
        /// outside the pivot row. It then rescores the pivot-row columns, merges identical ones,
        /// and relinks the survivors into the degree lists. Returns how many times A was compacted.
        /// </summary>
        private int FindOrdering(int rowCount, int columnCount, int aLength, int[] A, int[] head, int columnCount2, int maxDegree, int freePosition)
        {
            // Marks are stored as tagMark plus a set difference of at most columnCount, so capping
            // tagMark here keeps them from overflowing int.
            int maxMark = 2147483647 - columnCount;
            // Clearing sets live marks to 0 and tagMark to 1, so every row starts out reading as
            // not yet visited.
            int tagMark = this.ClearMark(rowCount);
            int minScore = 0;
            int garbageCount = 0;
            AMDOrdering.Trace1("colamd: Ordering, n_col2=%d\n", columnCount2);
            int orderIndex = 0;
            // orderIndex advances by each pivot's thickness plus any columns eliminated with it,
            // and columns dropped in InitializeScoring already hold positions from columnCount2
            // upward.
            while (orderIndex < columnCount2)
            {
                int cp;
                int cpEnd;
                int rp;
                int rpEnd;
                AMDOrdering.Assert(minScore >= 0);
                AMDOrdering.Assert(minScore <= columnCount);
                AMDOrdering.Assert(head[minScore] >= -1);
                // Finds the lowest non-empty score list. The scan stops at columnCount, so it
                // relies on a live column remaining while orderIndex is short of columnCount2.
                while (head[minScore] == -1 && minScore < columnCount)
                {
                    minScore++;
                }
                int pivotColumn = head[minScore];
                AMDOrdering.Assert(pivotColumn >= 0 && pivotColumn <= columnCount);
                // The pivot is the head of its list, so unlinking it only updates head and clears
                // the new head's previous link.
                int nextColumn = this.columnDegreeNext[pivotColumn];
                head[minScore] = nextColumn;
                if (nextColumn != -1)
                {
                    this.columnPrevious[nextColumn] = -1;
                }
                AMDOrdering.Assert(this.ColumnIsAlive(pivotColumn));
                AMDOrdering.Trace3("Pivot col: %d\n", pivotColumn);
                // Score and order share one array, so the score has to be read before the order
                // overwrites it.
                int pivotColumnScore = this.columnScore[pivotColumn];
                this.columnOrder[pivotColumn] = orderIndex;
                int pivotColumnThickness = this.columnThickness[pivotColumn];
                // Positions for all columns merged into this one are reserved now; OrderChildren
                // fills them in later.
                orderIndex += pivotColumnThickness;
                AMDOrdering.Assert(pivotColumnThickness > 0);
                // The pivot row holds distinct live columns, so it needs at most the pivot's score
                // or the count of still unordered columns in slots, whichever is smaller.
                int neededMemory = Math.Min(pivotColumnScore, columnCount - orderIndex);
                // When the pivot row might not fit before aLength, live columns and rows are
                // compacted to the front of A and free space starts right after them.
                if (freePosition + neededMemory >= aLength)
                {
                    freePosition = this.GarbageCollect(rowCount, columnCount, A, ref freePosition);
                    garbageCount++;
                    AMDOrdering.Assert(freePosition + neededMemory < aLength);
                    // Compaction stores each row's first column in the array shared with the
                    // marks, so marks must be reset afterwards.
                    tagMark = this.ClearMark(rowCount);
                }
                int pivotRowStart = freePosition;
                int pivotRowDegree = 0;
                // A negative thickness marks a column as already in the pivot row. Negating the
                // pivot's own thickness keeps it out of its own row.
                this.columnThickness[pivotColumn] = -pivotColumnThickness;
                cp = this.columnStart[pivotColumn];
                cpEnd = cp + this.columnLength[pivotColumn];
                while (cp < cpEnd)
                {
                    int row = A[cp++];
                    AMDOrdering.Trace4("Pivot col pattern %d %d\n", this.RowIsAlive(row), row);
                    if (this.RowIsDead(row))
                    {
                        continue;
                    }
                    rp = this.rowStart[row];
                    rpEnd = rp + this.rowLength[row];
                    while (rp < rpEnd)
                    {
                        int col = A[rp++];
                        int colThickness = this.columnThickness[col];
                        // Each live column enters the pivot row once; the pivot row degree adds
                        // thicknesses, not column counts.
                        if (colThickness > 0 && this.ColumnIsAlive(col))
                        {
                            this.columnThickness[col] = -colThickness;
                            AMDOrdering.Assert(freePosition < aLength);
                            A[freePosition++] = col;
                            pivotRowDegree += colThickness;
                        }
                    }
                }
                // Restores the pivot's thickness; the other columns stay negated until the next
                // phase reads them.
                this.columnThickness[pivotColumn] = pivotColumnThickness;
                maxDegree = Math.Max(maxDegree, pivotRowDegree);
                cp = this.columnStart[pivotColumn];
                cpEnd = cp + this.columnLength[pivotColumn];
                // Every row of the pivot column is absorbed into the new pivot row, so all are
                // killed; rows killed earlier are simply set dead again.
                while (cp < cpEnd)
                {
                    int row = A[cp++];
                    AMDOrdering.Trace3("Kill row in pivot col: %d\n", row);
                    this.KillRow(row);
                }
                int pivotRowLength = freePosition - pivotRowStart;
                int pivotRow;
                // The index of the pivot column's first row is reused as the row number of the new
                // pivot row. It was just killed and is revived at the end of the step if the row
                // has a nonzero degree.
                if (pivotRowLength > 0)
                {
                    pivotRow = A[this.columnStart[pivotColumn]];
                    AMDOrdering.Trace3("Pivotal row is %d\n", pivotRow);
                }
                else
                {
                    pivotRow = -1;
                    AMDOrdering.Assert(pivotRowLength == 0);
                }
                AMDOrdering.Assert(this.columnLength[pivotColumn] > 0 || pivotRowLength == 0);
                AMDOrdering.Trace3("** Computing set differences phase. **\n");
                AMDOrdering.Trace3("Pivot row: ");
                rp = pivotRowStart;
                rpEnd = rp + pivotRowLength;
                while (rp < rpEnd)
                {
                    int col = A[rp++];
                    AMDOrdering.Assert(this.ColumnIsAlive(col) && col != pivotColumn);
                    AMDOrdering.Trace3("Col: %d\n", col);
                    // Undoes the negative flag set while building the pivot row, recovering the
                    // thickness.
                    int colThickness = -this.columnThickness[col];
                    AMDOrdering.Assert(colThickness > 0);
                    this.columnThickness[col] = colThickness;
                    int curScore = this.columnScore[col];
                    int previousColumn = this.columnPrevious[col];
                    nextColumn = this.columnDegreeNext[col];
                    AMDOrdering.Assert(curScore >= 0);
                    AMDOrdering.Assert(curScore <= columnCount);
                    AMDOrdering.Assert(curScore >= -1);
                    // Takes the column out of its degree list, patching head when it was first; it
                    // is relinked with a new score in the final phase.
                    if (previousColumn == -1)
                    {
                        head[curScore] = nextColumn;
                    }
                    else
                    {
                        this.columnDegreeNext[previousColumn] = nextColumn;
                    }
                    if (nextColumn != -1)
                    {
                        this.columnPrevious[nextColumn] = previousColumn;
                    }
                    cp = this.columnStart[col];
                    cpEnd = cp + this.columnLength[col];
                    while (cp < cpEnd)
                    {
                        // For every live row in a pivot-row column, the mark becomes tagMark plus
                        // the row's degree outside the pivot row so far.
                        int row = A[cp++];
                        int mark = this.rowMark[row];
                        if (this.RowMarkIsDead(mark))
                        {
                            continue;
                        }
                        AMDOrdering.Assert(row != pivotRow);
                        // A mark below tagMark means the row has not been seen this step, so
                        // counting starts from its full degree. Worked example: tagMark 10 and
                        // degree 5; a column of thickness 2 leaves 3 (mark 13), and a later one of
                        // thickness 1 reads 13-10=3 and leaves 2 (mark 12).
                        int setDifference = mark - tagMark;
                        if (setDifference < 0)
                        {
                            AMDOrdering.Assert(this.rowDegree[row] <= maxDegree);
                            setDifference = this.rowDegree[row];
                        }
                        setDifference -= colThickness;
                        AMDOrdering.Assert(setDifference >= 0);
                        // A difference of zero means all the row's live columns lie inside the
                        // pivot row, so the pivot row covers it and the row is absorbed.
                        if (setDifference == 0)
                        {
                            AMDOrdering.Trace3("aggressive absorption. Row: %d\n", row);
                            this.KillRow(row);
                        }
                        else
                        {
                            this.rowMark[row] = setDifference + tagMark;
                        }
                    }
                }
                AMDOrdering.Trace3("** Adding set differences phase. **\n");
                rp = pivotRowStart;
                rpEnd = rp + pivotRowLength;
                // Rescores each pivot-row column from its rows' set differences, drops killed rows
                // from its list, and hashes its remaining row indices for supercolumn detection.
                while (rp < rpEnd)
                {
                    int col = A[rp++];
                    AMDOrdering.Assert(this.ColumnIsAlive(col) && col != pivotColumn);
                    uint hash = 0u;
                    int curScore = 0;
                    cp = this.columnStart[col];
                    int newCp = cp;
                    cpEnd = cp + this.columnLength[col];
                    AMDOrdering.Trace4("Adding set diffs for Col: %d.\n", col);
                    // Every live row left here was visited in the previous phase, so its mark
                    // minus tagMark is its set difference.
                    while (cp < cpEnd)
                    {
                        int row = A[cp++];
                        AMDOrdering.Assert(row >= 0 && row < rowCount);
                        int mark = this.rowMark[row];
                        if (this.RowMarkIsDead(mark))
                        {
                            continue;
                        }
                        AMDOrdering.Assert(mark > tagMark);
                        A[newCp++] = row;
                        hash += (uint)row;
                        curScore += mark - tagMark;
                        curScore = Math.Min(curScore, columnCount);
                    }
                    this.columnLength[col] = newCp - this.columnStart[col];
                    // With no rows left besides the pivot row, the column has the pivot's pattern.
                    // It is eliminated right after the pivot, and its thickness leaves the pivot
                    // row degree.
                    if (this.columnLength[col] == 0)
                    {
                        AMDOrdering.Trace4("further mass elimination. Col: %d\n", col);
                        this.KillPrincipalColumn(col);
                        pivotRowDegree -= this.columnThickness[col];
                        AMDOrdering.Assert(pivotRowDegree >= 0);
                        this.columnOrder[col] = orderIndex;
                        orderIndex += this.columnThickness[col];
                    }
                    else
                    {
                        AMDOrdering.Trace4("Preparing supercol detection for Col: %d.\n", col);
                        this.columnScore[col] = curScore;
                        // The hash is the sum of row indices modulo columnCount+1, so it fits
                        // head. Rows {2,5,9} with 10 columns give 16 mod 11 = 5.
                        hash %= (uint)(columnCount + 1);
                        AMDOrdering.Trace4(" Hash = %d, columnCount = %d.\n", hash, columnCount);
                        AMDOrdering.Assert((long)hash <= (long)columnCount);
                        int headColumn = head[(int)hash];
                        int firstColumn;
                        // head is shared with the degree lists. If head[hash] already holds a
                        // column, the bucket is stored in that column's head-hash slot; otherwise
                        // the bucket head is encoded as -(col+2), and -1 still means empty. Column
                        // 4 encodes as -6, and -(-6+2) decodes it back to 4.
                        if (headColumn > -1)
                        {
                            firstColumn = this.columnHeadHash[headColumn];
                            this.columnHeadHash[headColumn] = col;
                        }
                        else
                        {
                            firstColumn = -(headColumn + 2);
                            head[(int)hash] = -(col + 2);
                        }
                        this.columnHashNext[col] = firstColumn;
                        this.columnHash[col] = (int)hash;
                        AMDOrdering.Assert(this.ColumnIsAlive(col));
                    }
                }
                AMDOrdering.Trace3("** Supercolumn detection phase. **\n");
                // Must run after every pivot-row column is hashed and before scores are finalized,
                // because merged columns are skipped in the final phase.
                this.DetectSuperColumns(A, head, pivotRowStart, pivotRowLength);
                // Marking the pivot dead keeps it out of later pivot rows and makes it principal
                // for OrderChildren.
                this.KillPrincipalColumn(pivotColumn);
                // Every mark set this step is at most tagMark+maxDegree, so moving past that makes
                // them read as unvisited next time.
                tagMark += maxDegree + 1;
                if (tagMark >= maxMark)
                {
                    AMDOrdering.Trace2("clearing tag_mark\n");
                    tagMark = this.ClearMark(rowCount);
                }
                AMDOrdering.Trace3("** Finalize scores phase. **\n");
                rp = pivotRowStart;
                int newRp = rp;
                rpEnd = rp + pivotRowLength;
                // Compacts the pivot row to its surviving columns and appends the pivot row to
                // each one's row list.
                while (rp < rpEnd)
                {
                    int col = A[rp++];
                    if (this.ColumnIsDead(col))
                    {
                        continue;
                    }
                    A[newRp++] = col;
                    // This slot is free: each of these columns was reached through a row of the
                    // pivot column, and that row was dropped when the column was compacted.
                    A[this.columnStart[col] + this.columnLength[col]++] = pivotRow;
                    // New score = outside set differences + pivot row degree - own thickness,
                    // capped by the columns still unordered. Score 3, degree 6, thickness 2, 20
                    // columns and orderIndex 8 give min(7, 10) = 7.
                    int curScore = this.columnScore[col] + pivotRowDegree;
                    int maxScore = columnCount - orderIndex - this.columnThickness[col];
                    curScore -= this.columnThickness[col];
                    curScore = Math.Min(curScore, maxScore);
                    AMDOrdering.Assert(curScore >= 0);
                    this.columnScore[col] = curScore;
                    AMDOrdering.Assert(minScore >= 0);
                    AMDOrdering.Assert(minScore <= columnCount);
                    AMDOrdering.Assert(curScore >= 0);
                    AMDOrdering.Assert(curScore <= columnCount);
                    AMDOrdering.Assert(head[curScore] >= -1);
                    nextColumn = head[curScore];
                    this.columnDegreeNext[col] = nextColumn;
                    this.columnPrevious[col] = -1;
                    if (nextColumn != -1)
                    {
                        this.columnPrevious[nextColumn] = col;
                    }
                    head[curScore] = col;
                    minScore = Math.Min(minScore, curScore);
                }
                // The pivot row becomes a live row whose column list is the compacted pivot row.
                // Mark 0 lies below the new tagMark, so the row counts as unvisited. With zero
                // degree the row stays killed.
                if (pivotRowDegree > 0)
                {
                    this.rowStart[pivotRow] = pivotRowStart;
                    this.rowLength[pivotRow] = newRp - pivotRowStart;
                    this.rowDegree[pivotRow] = pivotRowDegree;
                    this.rowMark[pivotRow] = 0;
                }
            }
            return garbageCount;
        }
        /// <summary>
        /// Gives each merged column a position inside the block reserved for its supercolumn, then
        /// writes the inverse into p so p[k] is the column at position k. It relies on every column
        /// holding a distinct order by this point.
        /// </summary>
        private void OrderChildren(int columnCount, int[] p)
        {
            for (int i = 0; i < columnCount; i++)
            {
                AMDOrdering.Assert(this.ColumnIsDead(i));
                // Only merged columns still at order -1 need a position; principal and dropped
                // columns already have one.
                if (!this.ColumnIsDeadPrincipal(i) && this.columnOrder[i] == -1)
                {
                    int parent = i;
                    // Follows parent links, which may pass through columns that were merged later,
                    // until reaching a principal column.
                    do
                    {
                        parent = this.columnParent[parent];
                    }
                    while (!this.ColumnIsDeadPrincipal(parent));
                    int c = i;
                    int order = this.columnOrder[parent];
                    // The link is set straight to the principal and then followed, so this loop
                    // runs once per column. The column takes the principal's current order, and
                    // the principal moves up by one.
                    do
                    {
                        AMDOrdering.Assert(this.columnOrder[c] == -1);
                        this.columnOrder[c] = order++;
                        this.columnParent[c] = parent;
                        c = this.columnParent[c];
                    }
                    while (this.columnOrder[c] == -1);
                    // Worked example: a principal at 5 with thickness 3 and members a<b. a gets 5,
                    // b gets 6, and the principal ends at 7, the last slot of its block.
                    this.columnOrder[parent] = order;
                }
            }
            // Turns each column's position into p[position] = column.
            for (int c = 0; c < columnCount; c++)
            {
                p[this.columnOrder[c]] = c;
            }
        }
        /// <summary>
        /// Scans the pivot row's live columns; within each hash bucket it merges every column whose
        /// length, score and row list (compared entry by entry in stored order) equal an earlier
        /// one. The merged column is folded into that earlier column as a supercolumn. Each bucket
        /// is emptied once scanned.
        /// </summary>
        private void DetectSuperColumns(int[] A, int[] head, int pivotRowStart, int pivotRowLength)
        {
            int rp = pivotRowStart;
            int rpEnd = rp + pivotRowLength;
            while (rp < rpEnd)
            {
                int col = A[rp++];
                if (this.ColumnIsDead(col))
                {
                    continue;
                }
                int hash = this.columnHash[col];
                // Decodes the bucket head the same way FindOrdering stored it: a column's
                // head-hash slot, or -(head+2) in head itself.
                int headColumn = head[hash];
                int firstColumn;
                if (headColumn > -1)
                {
                    firstColumn = this.columnHeadHash[headColumn];
                }
                else
                {
                    firstColumn = -(headColumn + 2);
                }
                // Each column in turn acts as the candidate supercolumn and is compared with every
                // later column still in the bucket.
                for (int superColumn = firstColumn; superColumn != -1; superColumn = this.columnHashNext[superColumn])
                {
                    AMDOrdering.Assert(this.ColumnIsAlive(superColumn));
                    AMDOrdering.Assert(this.columnHash[superColumn] == hash);
                    int length = this.columnLength[superColumn];
                    int previousColumn = superColumn;
                    int c = this.columnHashNext[superColumn];
                    while (c != -1)
                    {
                        AMDOrdering.Assert(c != superColumn);
                        AMDOrdering.Assert(this.ColumnIsAlive(c));
                        AMDOrdering.Assert(this.columnHash[c] == hash);
                        // Cheap length and score tests rule out most pairs before the row lists
                        // are compared.
                        bool differs = this.columnLength[c] != length || this.columnScore[c] != this.columnScore[superColumn];
                        if (!differs)
                        {
                            int cp1 = this.columnStart[superColumn];
                            int cp2 = this.columnStart[c];
                            int i = 0;
                            while (i < length)
                            {
                                AMDOrdering.Assert(this.RowIsAlive(A[cp1]));
                                AMDOrdering.Assert(this.RowIsAlive(A[cp2]));
                                if (A[cp1++] != A[cp2++])
                                {
                                    break;
                                }
                                i++;
                            }
                            differs = (i != length);
                            if (!differs)
                            {
                                AMDOrdering.Assert(this.columnScore[c] == this.columnScore[superColumn]);
                                // The supercolumn takes over the merged column's thickness, and
                                // the merged column records its parent in the slot shared with
                                // thickness. Its order becomes -1 so OrderChildren places it.
                                this.columnThickness[superColumn] += this.columnThickness[c];
                                this.columnParent[c] = superColumn;
                                this.KillNonPrincipalColumn(c);
                                this.columnOrder[c] = -1;
                                // Unlinks the merged column from the bucket, so previousColumn
                                // stays put while the scan moves on.
                                this.columnHashNext[previousColumn] = this.columnHashNext[c];
                            }
                            else
                            {
                                previousColumn = c;
                            }
                        }
                        else
                        {
                            previousColumn = c;
                        }
                        c = this.columnHashNext[c];
                    }
                }
                // Clearing restores -1 to head or to the column's head-hash slot, which is shared
                // with its previous link. Later pivot-row columns with the same hash then find an
                // empty bucket.
                if (headColumn > -1)
                {
                    this.columnHeadHash[headColumn] = -1;
                }
                else
                {
                    head[hash] = -1;
                }
            }
        }
        /// <summary>
        /// Moves live columns' live rows, then live rows' live columns, to the front of A and
        /// returns the first free slot. Columns come first, while row marks still report liveness,
        /// because the row pass overwrites those marks.
        /// </summary>
        private int GarbageCollect(int rowCount, int columnCount, int[] A, ref int freePosition)
        {
            int destination = 0;
            // Columns are visited in index order, and the destination never passes the source, so
            // copying forward does not overwrite unread entries.
            for (int c = 0; c < columnCount; c++)
            {
                if (this.ColumnIsAlive(c))
                {
                    int source = this.columnStart[c];
                    AMDOrdering.Assert(destination <= source);
                    this.columnStart[c] = destination;
                    int length = this.columnLength[c];
                    for (int j = 0; j < length; j++)
                    {
                        int row = A[source++];
                        if (this.RowIsAlive(row))
                        {
                            A[destination++] = row;
                        }
                    }
                    this.columnLength[c] = destination - this.columnStart[c];
                }
            }
            // A row with no columns cannot be tagged and is killed. Other rows save their first
            // column and have it replaced by the row's complement, so the scan below can find row
            // starts.
            for (int r = 0; r < rowCount; r++)
            {
                if (this.RowIsAlive(r))
                {
                    if (this.rowLength[r] == 0)
                    {
                        AMDOrdering.Trace3("Defrag row kill\n");
                        this.KillRow(r);
                    }
                    else
                    {
                        int source = this.rowStart[r];
                        // The saved value is a column index of 0 or more and shares the row's mark
                        // slot, so the row still tests as alive during the scan.
                        this.rowFirstColumn[r] = A[source];
                        AMDOrdering.Assert(this.RowIsAlive(r));
                        A[source] = this.OnesComplement(r);
                    }
                }
            }
            // Column indices are 0 or more and tags are negative, so a negative entry marks a row
            // start. Everything else is stepped over one slot at a time.
            int position = destination;
            while (position < freePosition)
            {
                if (A[position++] < 0)
                {
                    position--;
                    // Decodes the tag and restores the saved first column before that row's list
                    // is copied.
                    int r = this.OnesComplement(A[position]);
                    AMDOrdering.Assert(r >= 0 && r < rowCount);
                    A[position] = this.rowFirstColumn[r];
                    AMDOrdering.Assert(this.RowIsAlive(r));
                    AMDOrdering.Assert(destination <= position);
                    this.rowStart[r] = destination;
                    int length = this.rowLength[r];
                    for (int j = 0; j < length; j++)
                    {
                        int c = A[position++];
                        if (this.ColumnIsAlive(c))
                        {
                            A[destination++] = c;
                        }
                    }
                    this.rowLength[r] = destination - this.rowStart[r];
                }
            }
            // Everything before this slot is compacted data, and everything from it up to aLength
            // is free.
            return destination;
        }
        /// <summary>
        /// Resets every live row's mark to 0 and returns 1 as the fresh tagMark, so every mark
        /// reads as older than the current tag. Killed rows keep -1.
        /// </summary>
        private int ClearMark(int rowCount)
        {
            for (int r = 0; r < rowCount; r++)
            {
                if (this.RowIsAlive(r))
                {
                    this.rowMark[r] = 0;
                }
            }
            return 1;
        }
        /// <summary>
        /// Prints a summary of a stats array. Negative statuses print their message and return
        /// without the counts, status 0 prints the counts, and status 1 adds the jumbled-entry
        /// details first. Other positive values print only the OK line.
        /// </summary>
        private static void PrintReport(string method, int[] stats)
        {
            if (stats == null)
            {
                AMDOrdering.Print("%s: No statistics available.\n", method);
                return;
            }
            int info1 = stats[4];
            int info2 = stats[5];
            int info3 = stats[6];
            if (stats[3] >= 0)
            {
                AMDOrdering.Print("%s: OK.  ", method);
            }
            else
            {
                AMDOrdering.Print("%s: ERROR.  ", method);
            }
            int status = stats[3];
            // The internal-error code is handled before the switch and ends the report with no
            // counts.
            if (status == -999)
            {
                AMDOrdering.Print("Internal error! Please contact authors (support@ordering.example).\n", new object[0]);
                return;
            }
            switch (status)
            {
            case -10:
                AMDOrdering.Print("Out of memory.\n", new object[0]);
                return;
            case -9:
                // Here slot 5 is the row, slot 6 the row count (the upper bound printed is that
                // count minus 1) and slot 4 the column.
                AMDOrdering.Print("Row index (row %d) out of bounds (%d to %d) in column %d.\n", AMDOrdering.ToIndex(info2), AMDOrdering.ToIndex(0), AMDOrdering.ToIndex(info3 - 1), AMDOrdering.ToIndex(info1));
                return;
            case -8:
                AMDOrdering.Print("Column %d has a negative number of nonzero entries (%d).\n", AMDOrdering.ToIndex(info1), info2);
                return;
            case -7:
                AMDOrdering.Print("Array A too small.\n", new object[0]);
                AMDOrdering.Print("        Need Alen >= %d, but given only Alen = %d.\n", info1, info2);
                return;
            case -6:
                AMDOrdering.Print("Invalid column pointer, p [0] = %d, must be zero.\n", info1);
                return;
            case -5:
                AMDOrdering.Print("Invalid number of nonzero entries (%d).\n", info1);
                return;
            case -4:
                AMDOrdering.Print("Invalid number of columns (%d).\n", info1);
                return;
            case -3:
                AMDOrdering.Print("Invalid number of rows (%d).\n", info1);
                return;
            case -2:
                AMDOrdering.Print("Array p (column pointers for matrix) not present.\n", new object[0]);
                return;
            case -1:
                AMDOrdering.Print("Array A (row indices of matrix) not present.\n", new object[0]);
                return;
            case 0:
                break;
            // Any positive status other than 1 ends the report after the OK line.
            default:
                if (status != 1)
                {
                    return;
                }
                AMDOrdering.Print("Matrix has unsorted or duplicate row indices.\n", new object[0]);
                AMDOrdering.Print("%s: number of duplicate or out-of-order row indices: %d\n", method, info3);
                AMDOrdering.Print("%s: last seen duplicate or out-of-order row index:   %d\n", method, AMDOrdering.ToIndex(info2));
                AMDOrdering.Print("%s: last seen in column:                             %d", method, AMDOrdering.ToIndex(info1));
                break;
            }
            // Only statuses 0 and 1 reach here and print the ignored-row, ignored-column and
            // compaction counts.
            AMDOrdering.Print("\n", new object[0]);
            AMDOrdering.Print("%s: number of dense or empty rows ignored:           %d\n", method, stats[0]);
            AMDOrdering.Print("%s: number of dense or empty columns ignored:        %d\n", method, stats[1]);
            AMDOrdering.Print("%s: number of garbage collections performed:         %d\n", method, stats[2]);
        }
    }
}

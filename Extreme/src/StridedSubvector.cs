/*
 * A vector view whose element i reads and writes parent element offset + i*stride, sharing the
 * parent's storage until CloneData copies the elements into a new vector and resets the view to
 * offset 0 and stride 1.
 */
using System;

namespace Extreme {
	
	internal sealed class StridedSubvector : Extreme.Mathematics.Vector {
		private Extreme.Mathematics.Vector parent;
		
		private int offset;
		private int stride;
		
		/// <summary>
		/// Length uses integer division: start 2, end 10, stride 3 gives 1 + 2 = 3 elements, at
		/// parent indices 2, 5 and 8.
		/// </summary>
		internal StridedSubvector(Extreme.Mathematics.Vector vector, int start, int end, int stride, Extreme.Mathematics.Intent intent): base(1+System.Math.Abs((end-start)/stride)) 
 { 
		this.parent = vector; offset = start; this.stride = stride; } 
		
		public override bool IsElementWritable(int index) {
			// Valid indices run from 0 to Length - 1; GetValue and SetValue do no such check.
			bool inRange  = index >= 0 && !(index > base.Length - 1);
            if (!inRange) throw new System.ArgumentOutOfRangeException("index");
			if (this.stride == 1)
				return this.parent.IsElementWritable(offset + index);
			return this.parent.IsElementWritable(offset + index*this.stride);
		}
		public override double GetValue(int index) {
			return this.parent[offset + index*this.stride];
		}
		public override void SetValue(double value, int index) {
			this.parent[offset + index*this.stride] = value;
		}
		public override void CloneData() {
			this.parent = Extreme.Mathematics.Vector.Create(ToArray());
			offset = 0;
			this.stride = 1;
		}
	}
}

/*
 * Implements IMath with no stored state: CreateMatrix always returns -1, GetMatrixData always
 * returns null, and the add, multiply, divide and set calls return without any effect.
 */
#pragma warning disable 1591

namespace Welvoro.Comm.Utils {
	class MathProvider : IMath {
		public int CreateMatrix(int rows, int cols, bool identity) {
			return -1;
		}
		
		public void AddMatrixes(int matrix1, int matrix2) {
			
		}

		public void MultMatrixes(int matrix1, int matrix2) {
			
		}

		public void DivideMatrixes(int matrix1, int matrix2) {
			
		}

		public void SetMatrixData(int matrix, double[] data) {
			
		}
		
		public double[] GetMatrixData(int matrix) {
			return null;
		}
	}
}

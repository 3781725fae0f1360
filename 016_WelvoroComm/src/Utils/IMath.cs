/*
 * Describes matrix arithmetic by integer handle: CreateMatrix returns the handle that the add,
 * multiply, divide and data get and set calls take.
 */
#pragma warning disable 1591

namespace Welvoro.Comm.Utils
{
    interface IMath
    {
        int CreateMatrix(int rows, int cols, bool identity);

        void AddMatrixes(int matrix1, int matrix2);
        void MultMatrixes(int matrix1, int matrix2);
        void DivideMatrixes(int matrix1, int matrix3);

        void SetMatrixData(int matrix, double[] data);
        double[] GetMatrixData(int matrix);

    }
}

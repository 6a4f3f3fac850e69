using System.Collections.Generic;
namespace project3{
	public class Matrix{ //this class contains a matrix

		private List<List<double>> matrix_ = new List<List<double>>(); //contains our matrix

		/**
		 * This method takes in a matric, defined using the List<List> data structure. It will then clear and update 
		 * the current matrix with the values passed in
		 * @param matrix contains the values to be passed in
		 **/
		public void SetMatrix(List<List<double>> matrix){//this method sets the matrix to some other matrix passed in
			Clear();
			List<double> row;
			// Rows are copied, so later changes to the caller's lists do not reach this matrix.
			foreach(List<double> vec in matrix){
				row = new List<double>();
				row.AddRange(vec);
				matrix_.Add(row);
			}
		}

		/**
		 * This method takes in two integer values which represent an x and a y coordinate in a matrix. It will return the 
		 * value at that point in the matrix
		 * @param r x coordinate
		 * @param c y coordinate
		 * @return value at the x and y coordinates in the matrix
		 **/
		public double GetValue(int r, int c){ //returns the value in the matrix
			return matrix_[r][c];
		}

		/**
		 * This method takes in to integers that represent a row in the matrix. It then swaps the two rows in the matrix.
		 * @param row0 integer index corresponding to a row in the matrix
		 * @param row1 integer index corresponding to a row in the matrix
		 **/
		public void SwapRows(int row0, int row1){ //swaps rows
			List<double> temp = matrix_[row0];
			matrix_[row0] = matrix_[row1];
			matrix_[row1] = temp;
		}

		/**
		 * This method is the implementation of the Gauss-Jordan algorithm. Called with a matrix loaded, it will apply
		 * the algorithm on the matrix.
		 **/
		public void GaussJordan(){//where the magic happens

			// Forward pass: normalise each pivot to 1 and clear entries below it.
			for (int row = 0; row < matrix_.Count; row ++){
				if (row == matrix_.Count - 1 && matrix_[row][row] == 0){
					return;
				}

				// A zero pivot is swapped only with the next row; if that also gives zero the
				// method stops and leaves the matrix part-reduced.
				if (matrix_[row][row] == 0){
					SwapRows(row, row+1);
				}

				if (matrix_[row][row] == 0){
					return;
				}

				//divide by mii (the diagonal)
				double pivot = matrix_[row][row];
				// Divides the whole row including the value column, so after both passes that
				// column holds the solution.
				for (int i = 0; i < matrix_[0].Count; i ++){
					matrix_[row][i] /= pivot;
				}

				//subtract down
				for (int j = row+1; j < matrix_.Count; j ++){
					double revFactor2 = matrix_[j][row];
					for (int k = 0; k < matrix_[0].Count; k ++){
						matrix_[j][k] -= revFactor2 * matrix_[row][k]; 
					}
				}
			}

			// Back pass clears entries above each unit pivot, leaving the identity with the
			// solution in the last column.
			for (int row2 = matrix_.Count-1; row2 >= 0; row2--){
				for (int j = row2-1; j >= 0; j --){
					double revFactor = matrix_[j][row2];
					for (int k = 0; k < matrix_[0].Count; k ++){
						matrix_[j][k] -= revFactor * matrix_[row2][k]; 
					}
				}
			}
		}

		/**
		 * Clears the matrix
		 **/
		public void Clear(){
			matrix_.Clear();
		}
	}
}

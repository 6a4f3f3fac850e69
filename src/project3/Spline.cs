using System;
using System.Collections.Generic;
using System.Drawing;

namespace project3{

	/// <summary>
	/// Natural cubic spline in truncated power form, solved separately for x and y against the
	/// parameter t = point index.
	/// </summary>
	public class Spline{

		private Matrix matrixX_ = new Matrix(); //contains x data for points
		private Matrix matrixY_ = new Matrix(); //contains y data for points

		/**
		 * This method takes in the user screen coordinated points and a time and computes the position of the spline at that 
		 * particular time. The time is a floating value in the range of 0 to the number of points minus one.
		 * @param ptList the current list of user screen coordinates that the user has placed on the screen
		 * @param t used to determine what time the spline has reached
		 **/
		public PointF ComputeSpline(List<PointF> ptList, float t){
			return new PointF {X = ComputeFunction(true, ptList ,t), Y = ComputeFunction(false, ptList, t)};
		}

		/**
		 * This method takes in a bool flag to determine if it should compute the x spline or y spline portion at the given time value
		 * which ranges from 0 to the number of points minus one
		 * @param x flag to determine compute the x or y matrix
		 * @param ptList list of the control points screen coordinate
		 * @param t a floating value, used to determine the value of the spline at this point
		 **/
		public float ComputeFunction(bool x, List<PointF> ptList, float t){
			float val = 0;
			// Basis is 1, t, t², t³ plus one truncated cubic (t-k)³ for each interior knot k =
			// 1..n-2, so the system has n+2 unknowns.
			int knotLen = ptList.Count - 2;
			if (x){
				// After GaussJordan the solved coefficients sit in the last column, index Count+2,
				// so ComputeMatricies must run on the same point count first.
				val += (float)matrixX_.GetValue(0,ptList.Count + 2);
				val += (float)matrixX_.GetValue(1,ptList.Count + 2)*t;
				val += (float)matrixX_.GetValue(2,ptList.Count + 2)*t*t;
				val += (float)matrixX_.GetValue(3,ptList.Count + 2)*t*t*t;
				int knotCtr = 1;
				for (int i = 0; i < knotLen; i ++){
					double po = Math.Pow((t - knotCtr), 3);
					// Truncation: the knot term contributes only once t passes knot k, e.g. t=1.5,
					// k=2 gives (-0.5)³ clamped to 0.
					po = (po < 0)? 0 : po;
					val += (float)(matrixX_.GetValue(4 + i, ptList.Count + 2)*po);
					knotCtr++;
				}
			}else{
				val += (float)matrixY_.GetValue(0, ptList.Count + 2);
				val += (float)matrixY_.GetValue(1, ptList.Count + 2)*t;
				val += (float)matrixY_.GetValue(2, ptList.Count + 2)*t*t;
				val += (float)matrixY_.GetValue(3, ptList.Count + 2)*t*t*t;
				int knotCtr = 1;
				for (int i = 0; i < knotLen; i ++){
					double po = Math.Pow((t - knotCtr), 3);
					po = (po < 0)? 0 : po;
					val += (float)(matrixY_.GetValue(4 + i, ptList.Count + 2) * po);
					knotCtr++;
				}
			}
			return val;
		}

		/**
		 * This method takes in a list of PointFs which represent the points that the user would like create a curve from.
		 * This method computes all the necessary variables needed to build the matricies and from which to create the curves
		 * @param ptList a list of PointFs that the user wants to transform into a curve
		 **/
		public void ComputeMatricies(List<PointF> ptList){

			//for the x portion
			List<List<double>> matrix = new List<List<double>>(); 
			List<double> newRow = new List<double>();
			// Rows 0..n-1 interpolate each point at t=i; rows n and n+1 set the second derivative
			// to zero at both ends, giving a square (n+2) system plus one value column.
			for (int i = 0; i < ptList.Count + 2; i ++){
				newRow = new List<double>();
				newRow = ComputeRow(true, ptList, i);
				matrix.Add(newRow);
			}
			matrixX_.SetMatrix(matrix);
			matrixX_.GaussJordan();
			// The same list object is reused for y, which is only sound because SetMatrix copies
			// each row.
			matrix.Clear();

			//for the y coordinates
			for (int i = 0; i < ptList.Count + 2; i ++){
				newRow = new List<double>();
				newRow = ComputeRow(false, ptList, i);
				matrix.Add(newRow);
			}
			matrixY_.SetMatrix(matrix);
			matrixY_.GaussJordan();
			matrix.Clear();
			newRow.Clear();
		}

		/**
		 * This method takes in whether it should compute the points for the x spline matrix or the y spline matrix. It also takes in 
		 * and index of which row it should compute its components for
		 * @param x a flag to describe whether the row should be computed the x matrix, or the y matrix
		 * @param ptList a list of PointF that represent where the user has clicked on screen
		 * @param t index to know what row in the matrix it should compute the values for
		 **/
		public List<double> ComputeRow(bool x, List<PointF> ptList, int t){
			List<double> row = new List<double>();
			int knotLen = ptList.Count-2;
			// With 4 points: row t=2 is 1, 2, 4, 8, (2-1)³=1, (2-2)³=0, then the coordinate.
			if (t < ptList.Count){//this section computes the first n rows
				row.Add(1);
				row.Add(t);
				row.Add(t*t);
				row.Add(t*t*t);

				//compute knots section
				int knotCtr = 1;
				for (int i = 0 ; i < knotLen; i ++){
					double po = Math.Pow((t - knotCtr), 3);
					po = (po < 0)? 0 : po;
					row.Add(po);
					knotCtr ++;
				}
				
				//the x coordinate or y coodinate of for the control point x_i
				if (x){
					row.Add(ptList[t].X);
				}else{
					row.Add(ptList[t].Y);
				}

			}else{	 //this section computes the last two relations, the second derivative at the end knots

				int knotEval;//which knot to evaluate
				// Row index n constrains t=0 and row n+1 constrains t=n-1.
				if (t == ptList.Count){ //evaluates the first knot
					knotEval = 0;
				}else{ //evaluates the last knot
					knotEval = ptList.Count-1;
				}
				row.Add(0); //second derivative of the constant term
				row.Add(0); //second derivative of the linear term
				row.Add(2); //second derivative of the quadratic term
				// d²/dt² of t³ is 6t.
				row.Add(6*knotEval);  //second derivative of the cubic term at knotEval

				//knot values
				int knotCtr = 1;
				for (int i = 0; i < knotLen; i ++){
					// d²/dt² of (t-k)³ is 6(t-k), again zero before the knot.
					double po = 6*(knotEval-knotCtr);
					po = (po < 0)? 0 : po;
					row.Add(po);
					knotCtr ++;
				}
				// Right-hand side zero makes the ends natural.
				row.Add(0);//the second derivative at the end knot is always zero
			}

			return row;
		}

		/**
		 * Clears the two spline matricies. Most likely will be called before the user is resetting their curves.
		 **/
		public void ClearMatricies(){
			matrixX_.Clear();
			matrixY_.Clear();
		}
	}
}

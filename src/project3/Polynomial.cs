/*
 * Fits a curve through an ordered list of points by treating the point at index i as the sample at
 * parameter t = i, and builds Newton interpolation coefficients separately for X and Y.
 * ComputeDivDiffCoefLists fills both coefficient lists from a point list. ComputeNewtonForm then
 * evaluates the curve at any t, so it must be called afterwards with a list of the same count.
 * ClearDivDiffCoefLists empties that shared state.
 */
using System.Collections.Generic;
using System.Drawing;

namespace project3
{
    public class Polynomial
    {
        // Coefficients
        private List<float> divDiffCoefListX_ = new List<float>();
        private List<float> divDiffCoefListY_ = new List<float>();

        //  Newton Polynomial form, evaluated for X and Y separately:
        //
        //  c0 + c1*t + c2*t*(t-1) + c3*t*(t-1)*(t-2) + ... + cn*t*(t-1)*...*(t-n+1)
        public PointF ComputeNewtonForm(List<PointF> ptList, float t)
        {
            PointF point = new PointF();

            // First two terms 
            point.X = divDiffCoefListX_[0];
            point.Y = divDiffCoefListY_[0];

            // Needs at least two coefficients, since index 1 is read unconditionally.
            point.X +=  divDiffCoefListX_[1] * t;
            point.Y +=  divDiffCoefListY_[1] * t;

            if (ptList.Count > 2)
            {
                for (int i = 2; i < ptList.Count; i++)
                {
                    // a builds (t-1)(t-2)...(t-i+1), and the leading t is multiplied in below.
                    // Example: X values 0, 2, 6 give coefficients 0, 2, 1, so t = 2 yields 0 + 2*2
                    // + 1*2*1 = 6, the third point.
                    float a = t - 1;
                    
                    for (int j = 3; j <= i; j++)
                    {
                        a *= (t - j + 1);
                    }

                    point.X += divDiffCoefListX_[i] * t * a;
                    point.Y += divDiffCoefListY_[i] * t * a;
                }
            }

            return point;
        }

        #region Divided Difference Coefiicients of X and Y
        //
        //    Newton divided difference coefficient:
        //
        // 
        //    f[x0] = f(x0)
        //    .
        //    .
        //    .
        //    f[x0, x1, ..., xk] = (f[x1, ..., xk] - f[x0, x1, ..., xk-1])/k
        //
        #region DividedDifferenceCoefficientX
        private float DividedDifferenceCoefficientX(List<PointF> ptList, int k, int i)
        {
            // Nodes are spaced 1 apart, so the divisor is just k. Each level makes two recursive
            // calls until k reaches 0.
            if (k == 0)
            {
                return ptList[i].X;
            }

            float num1 = DividedDifferenceCoefficientX(ptList, k - 1, i);
            float num2 = DividedDifferenceCoefficientX(ptList, k - 1, i + 1);

            return (num2 - num1) / k;
        }

        private void ComputeDivDiffCoefListX(List<PointF> ptList)
        {
            // Clearing first stops coefficients from an earlier point list from lingering after
            // the new ones.
            divDiffCoefListX_.Clear();

            for (int i = 0; i < ptList.Count; i++)
                divDiffCoefListX_.Add(DividedDifferenceCoefficientX(ptList, i, 0));
        }
        #endregion

        #region DividedDifferenceCoefficientY
        private float DividedDifferenceCoefficientY(List<PointF> ptList, int k, int i)
        {
            if (k == 0)
            {
                return ptList[i].Y;
            }

            float num1 = DividedDifferenceCoefficientY(ptList, k - 1, i);
            float num2 = DividedDifferenceCoefficientY(ptList, k - 1, i + 1);

            return (num2 - num1) / k;
        }
        private void ComputeDivDiffCoefListY(List<PointF> ptList)
        {
            divDiffCoefListY_.Clear();

            for (int i = 0; i < ptList.Count; i++)
                divDiffCoefListY_.Add(DividedDifferenceCoefficientY(ptList, i, 0));
        }
        #endregion

        public void ComputeDivDiffCoefLists (List<PointF> ptList)
        {
            // Both axes use the same t nodes, so the curve passes through each point at t equal to
            // its index.
            ComputeDivDiffCoefListX(ptList);
            ComputeDivDiffCoefListY(ptList);
        }
        #endregion

        public void ClearDivDiffCoefLists()
        {
            divDiffCoefListX_.Clear();
            divDiffCoefListY_.Clear();
        }
    }
}

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using project3;
using Xunit;

namespace Curves.Tests
{
    // Drives the Curves window as a user does (menu, radio buttons, sliders, knot text, mouse on
    // panel1) and reads what panel1 paints back through DrawToBitmap.
    public class CurvesTests : IDisposable
    {
        // The four sample points Form1 starts with.
        static readonly PointF[] P = { new PointF(150, 500), new PointF(350, 250), new PointF(700, 200), new PointF(900, 400) };
        readonly Form1 form = new Form1();

        public CurvesTests() { form.Show(); }
        public void Dispose() { form.Close(); }

        T Get<T>(string field) => (T)typeof(Form1).GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);

        void Mouse(string what, float x, float y) =>
            typeof(Control).GetMethod("On" + what, BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(Get<Panel>("panel1"), new object[] { new MouseEventArgs(MouseButtons.Left, 1, (int)x, (int)y, 0) });

        Bitmap Shot()
        {
            Panel panel = Get<Panel>("panel1");
            Bitmap b = new Bitmap(panel.Width, panel.Height);
            panel.DrawToBitmap(b, new Rectangle(0, 0, panel.Width, panel.Height));
            return b;
        }

        // True when a pixel within one of (x, y) has about colour c.
        static bool Has(Bitmap b, float x, float y, Color c)
        {
            for (int dx = -1; dx <= 1; dx++)
                for (int dy = -1; dy <= 1; dy++)
                {
                    Color p = b.GetPixel((int)Math.Round(x) + dx, (int)Math.Round(y) + dy);
                    if (Math.Abs(p.R - c.R) + Math.Abs(p.G - c.G) + Math.Abs(p.B - c.B) < 40) return true;
                }
            return false;
        }

        static PointF Bezier(float t)
        {
            float s = 1 - t;
            float[] w = { s * s * s, 3 * s * s * t, 3 * s * t * t, t * t * t };
            return new PointF(w[0] * P[0].X + w[1] * P[1].X + w[2] * P[2].X + w[3] * P[3].X,
                              w[0] * P[0].Y + w[1] * P[1].Y + w[2] * P[2].Y + w[3] * P[3].Y);
        }

        [Fact]
        public void BezierCurvesByNliBernsteinAndMidpointSubdivision()
        {
            Get<ToolStripMenuItem>("bezierCurvesToolStripMenuItem").PerformClick();
            Bitmap b = Shot();
            PointF c = Bezier(0.3f), m = Bezier(0.5f);
            Assert.True(Has(b, c.X, c.Y, Color.LightPink));
            Assert.True(Has(b, m.X, m.Y - 4, Color.LightBlue)); // t marker at t = 0.5, above the curve drawn over it
            // First shell at t = 0.5 runs through the edge midpoints; (387.5, 300) lies halfway
            // between the first two.
            Assert.True(Has(b, 387.5f, 300, Color.LightBlue));

            Get<RadioButton>("rbBB").PerformClick();
            b = Shot();
            Assert.True(Has(b, c.X, c.Y, Color.LightPink));
            Assert.False(Has(b, 387.5f, 300, Color.LightBlue));

            Get<RadioButton>("rbMidpoint").PerformClick();
            Assert.True(Has(Shot(), c.X, c.Y, Color.LightPink)); // k = 6 lies on the curve
            // k = 3: four quarter polygons; the first and last pass through (9 P0 + 6 P1 + P2) / 16
            // and (P1 + 6 P2 + 9 P3) / 16, which a finer split would not reach.
            Get<TrackBar>("trackBarK").Value = 3;
            b = Shot();
            Assert.True(Has(b, 259.375f, 387.5f, Color.LightPink));
            Assert.True(Has(b, 790.625f, 315.625f, Color.LightPink));
        }

        [Fact]
        public void SplinesDrawNewtonPolynomialAndNaturalSpline()
        {
            Get<ToolStripMenuItem>("splinesToolStripMenuItem").PerformClick();
            // At u = 0.5 the cubic through the points (Lagrange form) is at (212.5, 353.125); the
            // natural spline (second derivatives M1, M2 from 4 M1 + M2 = r1, M1 + 4 M2 = r2) at
            // (231.25, 361.25).
            Bitmap b = Shot();
            Assert.True(Has(b, 212.5f, 353.125f, Color.LightBlue));
            Assert.False(Has(b, 231.25f, 361.25f, Color.LightBlue));
            Get<RadioButton>("radioButtonSpline").PerformClick();
            b = Shot();
            Assert.True(Has(b, 231.25f, 361.25f, Color.LightBlue));
            Assert.False(Has(b, 212.5f, 353.125f, Color.LightBlue));
        }

        [Fact]
        public void BSplinesFollowKnotTextAndDegree()
        {
            // Opens on cubic B-splines, knots 0..8: the span [3, 4] starts at (P0 + 4 P1 + P2) / 6
            // and has the marker at t = 3.5, (P0 + 23 P1 + 23 P2 + P3) / 48.
            Bitmap b = Shot();
            Assert.True(Has(b, 375, 283.33f, Color.LightPink));
            Assert.True(Has(b, 525, 230.375f, Color.LightBlue));

            TextBox knots = Get<TextBox>("textBoxKnot");
            knots.Text = "0 0 5";
            Get<Button>("buttonKnot").PerformClick();
            Assert.Equal("0 0 5 6 7 8 9 10 11 ", knots.Text);
            // Cox-de Boor with these knots: the span [6, 7] starts at (394.05, 259.52); t = 6.2 gives (442.35, 245.21).
            b = Shot();
            Assert.True(Has(b, 442.35f, 245.21f, Color.LightPink));
            Assert.False(Has(b, 375, 283.33f, Color.LightPink));

            // Degree 2: knots rebuilt as 0..7, the curve starts at (P0 + P1) / 2.
            Get<TrackBar>("trackBarD").Value = 2;
            Assert.Equal("0 1 2 3 4 5 6 7 ", knots.Text);
            Assert.True(Has(Shot(), 250, 375, Color.LightPink));
        }

        [Fact]
        public void PointsAreAddedUpToTwentyDraggedAndCleared()
        {
            CheckBox add = Get<CheckBox>("checkBoxAdd");
            add.Checked = true;
            Mouse("MouseClick", 500, 100);
            Assert.True(Has(Shot(), 500, 100, Color.LightGreen));
            Assert.Equal("0 1 2 3 4 5 6 7 8 9 ", Get<TextBox>("textBoxKnot").Text); // one more knot

            for (int i = 0; i < 15; i++)
                Mouse("MouseClick", 50 + 60 * i, 560);
            Assert.False(add.Checked);
            Assert.False(add.Enabled);
            Mouse("MouseClick", 950, 80);
            Assert.False(Has(Shot(), 950, 80, Color.LightGreen)); // a 21st point is not added

            Mouse("MouseDown", 352, 248);
            Mouse("MouseMove", 400, 150);
            Mouse("MouseUp", 400, 150);
            Mouse("MouseClick", 400, 150);
            Bitmap b = Shot();
            Assert.True(Has(b, 400, 150, Color.LightGreen));
            Assert.False(Has(b, P[1].X, P[1].Y, Color.LightGreen));
            Assert.True(Has(b, 408.33f, 216.67f, Color.LightPink)); // curve start (P0 + 4 P1 + P2) / 6 follows P1

            Get<Button>("buttonClear").PerformClick();
            Assert.False(Has(Shot(), 400, 150, Color.LightGreen));
            Assert.True(add.Checked);
            Assert.True(add.Enabled);
        }

        [Fact]
        public void DividedDifferencesGiveTheNewtonPolynomial()
        {
            // X 0, 2, 6 at t = 0, 1, 2: differences 2 and 4, then (4 - 2) / 2 = 1, so
            // p(t) = 2t + t(t - 1) and p(3) = 12.
            var pts = new List<PointF> { new PointF(0, 5), new PointF(2, 5), new PointF(6, 5) };
            var poly = new Polynomial();
            poly.ComputeDivDiffCoefLists(pts);
            Assert.Equal(12f, poly.ComputeNewtonForm(pts, 3).X, 3);
            Assert.Equal(5f, poly.ComputeNewtonForm(pts, 3).Y, 3);
            // Five samples of t^3: the fourth difference vanishes and the form reproduces t^3.
            var cubic = new List<PointF>();
            for (int i = 0; i < 5; i++) cubic.Add(new PointF(i * i * i, 0));
            poly.ComputeDivDiffCoefLists(cubic);
            Assert.Equal(15.625f, poly.ComputeNewtonForm(cubic, 2.5f).X, 2);
        }

        [Fact]
        public void SplineSolveInterpolatesWithNaturalEnds()
        {
            var pts = new List<PointF>();
            for (int i = 0; i < 6; i++) pts.Add(new PointF(i * i * 10, (i % 2) * 100));
            var spline = new Spline();
            spline.ComputeMatricies(pts);
            foreach (int i in new[] { 0, 2, 3, 5 })
            {
                Assert.Equal(pts[i].X, spline.ComputeSpline(pts, i).X, 1);
                Assert.Equal(pts[i].Y, spline.ComputeSpline(pts, i).Y, 1);
            }
            // Second differences vanish at both ends but not inside.
            Func<float, float> d2 = t => spline.ComputeFunction(false, pts, t - 0.05f) - 2 * spline.ComputeFunction(false, pts, t) + spline.ComputeFunction(false, pts, t + 0.05f);
            Assert.InRange(d2(0.05f), -0.5f, 0.5f);
            Assert.InRange(d2(4.95f), -0.5f, 0.5f);
            Assert.True(Math.Abs(d2(1)) > 1);

            // A zero pivot is swapped with the next row: y = 2, x + y = 3 gives x = 1, y = 2.
            var m = new Matrix();
            m.SetMatrix(new List<List<double>> { new List<double> { 0, 1, 2 }, new List<double> { 1, 1, 3 } });
            m.GaussJordan();
            Assert.Equal(1, m.GetValue(0, 2), 9);
            Assert.Equal(2, m.GetValue(1, 2), 9);
        }

        [Theory]
        [InlineData("0 1 2 3 4 5 6 7", "0 1 2 3 4 5 6 7 8 ")] // one knot short
        [InlineData("0 1 2 3 4 5 6 7 8 9 10 11", "0 1 2 3 4 5 6 7 8 ")] // cut
        public void KnotTextOneShortIsPaddedAndTooLongIsCut(string typed, string entered)
        {
            TextBox knots = Get<TextBox>("textBoxKnot");
            knots.Text = typed;
            Get<Button>("buttonKnot").PerformClick();
            Assert.Equal(entered, knots.Text);
        }

        [Fact]
        public void KnotTextWithAWordOrAnEmptySpanDrawsNoCurve()
        {
            TextBox knots = Get<TextBox>("textBoxKnot");
            // "x" is padded from 0 and then leaves the sequence one knot short.
            knots.Text = "0 1 x";
            Get<Button>("buttonKnot").PerformClick();
            Assert.Equal("0 1 x 1 2 3 4 5 6 ", knots.Text);
            Assert.False(Has(Shot(), 375, 283.33f, Color.LightPink));
            // Knots 3 and 4 are equal, so the one span drawn is empty.
            knots.Text = "0 1 2 3 3 5 6 7 8";
            Assert.False(Has(Shot(), 375, 283.33f, Color.LightPink));
        }
    }
}

/*
 * Draws Bezier curves, interpolating curves and B-splines through control points that the user
 * places and drags on a panel. The Part menu picks one of three modes. Each mode shows its own
 * radio buttons, track bars and checkboxes and sets method_, which chooses the branch of
 * panel1_Paint that samples and draws the curve. Control points live in ptList_. Clicks append
 * points, and pressing on a marker then moving drags that point until release. In B-spline mode
 * the knot text box holds the knot sequence, and adding a point or changing the degree rebuilds a
 * default sequence and the range of the t track bar before the panel repaints.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace project3
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// PT_SIZE is the width of the point markers, drawn 10 pixels out from each point.
        /// MAXIMUM_PTS is the cap that checkBoxAdd_Paint enforces.
        /// </summary>
        const int PT_SIZE = 20, MAXIMUM_PTS = 20;
        /// <summary>
        /// Parameter increment for every sampled curve, about 1000 samples per unit of parameter.
        /// It is also the tolerance for picking the sample nearest the t track bar value when the t
        /// marker is placed.
        /// </summary>
        const float T_STEP = 0.001f;
        /// <summary>
        /// Mode chosen from the Part menu. Paint reads it to decide whether to draw the control
        /// polygon, and mouse clicks read it to decide whether to rebuild the knot sequence.
        /// </summary>
        Part part_;
        /// <summary>
        /// Chooses the branch of panel1_Paint. The menu handlers and the radio button handlers set
        /// it.
        /// </summary>
        Method method_;
        /// <summary>
        /// Graphics of the most recent panel paint event, reassigned at the start of every
        /// panel1_Paint.
        /// </summary>
        private Graphics graphics_;
        /// <summary>
        /// True from a mouse press on a point marker until release. While it is true, MouseMove
        /// rewrites ptList_[ptToMove_].
        /// </summary>
        private bool ptMove_;
        /// <summary>
        /// Index of the dragged point in ptList_. panel1_MouseDown counts it up and MouseUp resets
        /// it to 0.
        /// </summary>
        private int ptToMove_;
        /// <summary>
        /// Shared drawing color and pen. Every drawing step sets the color and width it needs
        /// before use, so no step relies on an earlier one's settings.
        /// </summary>
        private Color color_ = Color.Black;
        private Pen pen_ = new Pen(Color.Black);
        /// <summary>
        /// Scratch point reused for each clicked or computed point. PointF is a struct, so adding
        /// it to a list stores a copy, and later writes leave stored entries unchanged.
        /// </summary>
        private PointF pt_ = new PointF();
        /// <summary>
        /// Control points in panel pixel coordinates, in curve order. The constructor seeds four.
        /// </summary>
        private List<PointF> ptList_ = new List<PointF>();
        /// <summary>
        /// Sample buffer for the polynomial and spline curves, filled and cleared within one paint.
        /// </summary>
        private List<PointF> curveList_ = new List<PointF>();
        /// <summary>
        /// binomialCoef[k, n] holds n choose k for 0 &lt;= k &lt;= n &lt;= 50.
        /// ComputePascalIdentity fills it once, and the BB branch reads it.
        /// </summary>
        private int[,] binomialCoef = new int[51, 51];
        private Polynomial polynomial_ = new Polynomial();
        private Spline spline_ = new Spline();
        private enum Part
        {
            BEZIER, SPLINE, BSPLINE
        }
        /// <summary>
        /// Paint methods: three Bezier evaluations, the two interpolating curves of Splines mode,
        /// and the B-spline.
        /// </summary>
        private enum Method
        {
            NLI, BB, MIDPOINT, POLYNOMIAL, SPLINE, BSPLINE
        }
        /// <summary>
        /// Seeds four control points, then enters B-spline mode through its menu item so the
        /// controls, the t range and the default knot text are set up. The binomial table is filled
        /// after that click, which is fine because B-spline painting never reads the table.
        /// </summary>
        public Form1()
        {
            InitializeComponent();
            pt_.X = 150;
            pt_.Y = 500;
            ptList_.Add(pt_);
            pt_.X = 350;
            pt_.Y = 250;
            ptList_.Add(pt_);
            pt_.X = 700;
            pt_.Y = 200;
            ptList_.Add(pt_);
            pt_.X = 900;
            pt_.Y = 400;
            ptList_.Add(pt_);
            bSplinesToolStripMenuItem.PerformClick();
            ComputePascalIdentity();
            panel1.Refresh();
        }
        /// <summary>
        /// Builds Pascal's triangle with the second index as n. Row 0 and the diagonal are 1, and
        /// each inner entry is C(n-1, k-1) + C(n-1, k). For example, binomialCoef[2, 4] =
        /// binomialCoef[1, 3] + binomialCoef[2, 3] = 3 + 3 = 6.
        /// </summary>
        private void ComputePascalIdentity()
        {
            for (int i = 0; i < 51; ++i)
            {
                binomialCoef[0, i] = 1;
                binomialCoef[i, i] = 1;
            }
            for (int i = 2; i < 51; ++i)
            {
                for (int j = 1; j < i; ++j)
                {
                    if (binomialCoef[j, i] != 1)
                    {
                        // Column i-1 is complete before column i starts, so both terms read here
                        // are final.
                        binomialCoef[j, i] = binomialCoef[j - 1, i - 1] + binomialCoef[j, i - 1];
                    }
                }
            }
        }
        /// <summary>
        /// Repaints everything from ptList_ on each paint. It draws the control polygon in Bezier
        /// and B-spline modes, then the curve for method_ when there are at least two points, then
        /// the point markers on top. Nothing is cached between paints; each curve is resampled
        /// every time.
        /// </summary>
        private void panel1_Paint(object sender, PaintEventArgs e)
        {
            graphics_ = e.Graphics;
            if (part_ == Part.BEZIER || part_ == Part.BSPLINE)
            {
                // DrawLines needs at least two points, hence the count check.
                if (checkBoxShowLines.Checked && ptList_.Count > 1)
                {
                    PointF[] pts = ptList_.ToArray();
                    color_ = Color.LightBlue;
                    pen_.Color = color_;
                    pen_.Width = 2.0f;
                    graphics_.DrawLines(pen_, pts);
                }
            }
            // With fewer than two points no curve is drawn, only the markers below.
            if (ptList_.Count > 1)
            {
                switch (method_)
                {
                    // De Casteljau's algorithm kept as one flat triangle. NLIpts holds the n
                    // control points, then the n-1 points of level 1, then the n-2 points of level
                    // 2, down to the single curve point at index totalPTs - 1. The whole triangle
                    // is rebuilt for each sample step.
                    case Method.NLI:
                        List<PointF> NLIpts = new List<PointF>();
                        List<PointF> NLIptsShell = new List<PointF>();
                        List<PointF> NLIpC = new List<PointF>();
                        List<PointF> NLIpRC = new List<PointF>();
                        // In Bezier mode the track bar runs from 0 to 100, which gives t in [0,
                        // 1]. Shells and the marker are shown at this t.
                        float t = trackBarT.Value / 100f;
                        // Index where level 2 begins, after the n control points and the n-1
                        // points of level 1.
                        int deCasteljauStep = ptList_.Count + (ptList_.Count - 1);
                        int shellCount = 1, totalPTs = ptList_.Count;
                        for (float step = 0; step <= 1; step += T_STEP)
                        {
                            deCasteljauStep = ptList_.Count + (ptList_.Count - 1);
                            shellCount = 1;
                            totalPTs = ptList_.Count;
                            NLIpts.Clear();
                            NLIptsShell.Clear();
                            foreach (PointF pt in ptList_)
                            {
                                NLIpts.Add(pt);
                            }
                            // totalPTs becomes n + (n-1) + ... + 1 = n(n+1)/2, the size of the
                            // full triangle. For n = 4 that is 10.
                            for (int j = ptList_.Count - 1; j > 0; --j)
                            {
                                totalPTs += j;
                            }
                            for (int j = ptList_.Count; j < totalPTs; ++j)
                            {
                                // Reaching deCasteljauStep starts the next level. After the
                                // increment, that level holds n - shellCount points, so the next
                                // boundary moves forward by that count. For n = 4 the levels start
                                // at indices 4, 7 and 9.
                                if (j == deCasteljauStep)
                                {
                                    ++shellCount;
                                    deCasteljauStep += ptList_.Count - shellCount;
                                    // Before the shell is cleared, the level just finished is
                                    // drawn if this sample matches t. LightBlue marks t = 0.5 and
                                    // LightGray any other t.
                                    if (checkBoxShowShells.Checked && Math.Abs(step - t) < T_STEP)
                                    {
                                        PointF[] shellpts = NLIptsShell.ToArray();
                                        if (trackBarT.Value == 50)
                                        {
                                            color_ = Color.LightBlue;
                                        }
                                        else
                                        {
                                            color_ = Color.LightGray;
                                        }
                                        pen_.Color = color_;
                                        pen_.Width = 1.0f;
                                        graphics_.DrawLines(pen_, shellpts);
                                    }
                                    NLIptsShell.Clear();
                                }
                                // Each new point blends two neighbours from the previous level.
                                // With shellCount = s, index j - (n - s + 1) is the left neighbour
                                // and the next index is the right one. For n = 4, level-1 point j
                                // = 4 blends indices 0 and 1, and level-2 point j = 7 blends 4 and
                                // 5.
                                pt_.X = (1 - step) * NLIpts[j - (ptList_.Count - (shellCount - 1))].X + step * NLIpts[j - (ptList_.Count - shellCount)].X;
                                pt_.Y = (1 - step) * NLIpts[j - (ptList_.Count - (shellCount - 1))].Y + step * NLIpts[j - (ptList_.Count - shellCount)].Y;
                                NLIpts.Add(pt_);
                                NLIptsShell.Add(pt_);
                            }
                            NLIpRC.Clear();
                            shellCount = 0;
                            deCasteljauStep = 0;
                            for (int j = 0; j < ptList_.Count; ++j)
                            {
                                NLIpRC.Add(NLIpts[deCasteljauStep]);
                                deCasteljauStep += ptList_.Count - shellCount;
                                ++shellCount;
                            }
                            shellCount = ptList_.Count - 2;
                            deCasteljauStep = totalPTs - 2;
                            for (int j = 0; j < ptList_.Count - 1; ++j)
                            {
                                NLIpRC.Add(NLIpts[deCasteljauStep]);
                                deCasteljauStep -= ptList_.Count - shellCount;
                                --shellCount;
                            }
                            // The last triangle entry is the curve point at this step.
                            NLIpC.Add(NLIpts[totalPTs - 1]);
                            if (checkBoxShowPoints.Checked && Math.Abs(step - t) < T_STEP)
                            {
                                if (trackBarT.Value == 50)
                                {
                                    color_ = Color.LightBlue;
                                }
                                else
                                {
                                    color_ = Color.LightGray;
                                }
                                graphics_.FillEllipse(new SolidBrush(color_), NLIpts[totalPTs - 1].X - 5, NLIpts[totalPTs - 1].Y - 5, 10, 10);
                            }
                        }
                        // The sampled curve is drawn once after the loop, so it lies over the
                        // shells and under the control point markers.
                        if (checkBoxShowCurve.Checked)
                        {
                            PointF[] pts = NLIpC.ToArray();
                            color_ = Color.LightPink;
                            pen_.Color = color_;
                            pen_.Width = 3.0f;
                            graphics_.DrawLines(pen_, pts);
                        }
                        NLIpts.Clear();
                        NLIptsShell.Clear();
                        NLIpC.Clear();
                        NLIpRC.Clear();
                        break;
                    // Evaluates the Bernstein form directly: the sum over j of C(n, j)(1-u)^(n-j)
                    // u^j P_j, with n = count - 1. For four points at u = 0.5 the weights are 1/8,
                    // 3/8, 3/8 and 1/8.
                    case Method.BB:
                        List<PointF> BBpC = new List<PointF>();
                        t = trackBarT.Value / 100f;
                        for (float u = 0; u <= 1; u += T_STEP)
                        {
                            int n = ptList_.Count - 1;
                            pt_.X = 0;
                            pt_.Y = 0;
                            for (int j = 0; j < ptList_.Count; ++j)
                            {
                                // binomialCoef is indexed [j, n], which gives n choose j.
                                pt_.X += (float)(binomialCoef[j, n] * Math.Pow(1 - u, n - j) * Math.Pow(u, j)) * ptList_[j].X;
                                pt_.Y += (float)(binomialCoef[j, n] * Math.Pow(1 - u, n - j) * Math.Pow(u, j)) * ptList_[j].Y;
                            }
                            BBpC.Add(pt_);
                            if (checkBoxShowPoints.Checked && Math.Abs(u - t) < T_STEP)
                            {
                                if (trackBarT.Value == 50)
                                {
                                    color_ = Color.LightBlue;
                                }
                                else
                                {
                                    color_ = Color.LightGray;
                                }
                                graphics_.FillEllipse(new SolidBrush(color_), pt_.X - 5, pt_.Y - 5, 10, 10);
                            }
                        }
                        if (checkBoxShowCurve.Checked)
                        {
                            PointF[] pts = BBpC.ToArray();
                            color_ = Color.LightPink;
                            pen_.Color = color_;
                            pen_.Width = 3.0f;
                            graphics_.DrawLines(pen_, pts);
                        }
                        BBpC.Clear();
                        break;
                    // Repeated midpoint subdivision. Each polygon is split at t = 0.5 with the
                    // same flat de Casteljau triangle as the NLI branch, and its left and right
                    // edges become two new control polygons. Polygons are processed breadth first
                    // through a queue, and the halves produced at depth K - 1 are drawn, where K
                    // is the k track bar (1 to 6). That gives 2^(K-1) pieces; K = 1 draws the
                    // control polygon itself.
                    case Method.MIDPOINT:
                        List<PointF> MPpts = new List<PointF>();
                        List<PointF> MPptsShell = new List<PointF>();
                        List<PointF> MPpC = new List<PointF>();
                        List<List<PointF>> MPpRC = new List<List<PointF>>();
                        List<PointF> MPptsBlank = new List<PointF>();
                        Queue<List<PointF>> MPptQueueIterate = new Queue<List<PointF>>();
                        float tMid = 0.5f;
                        int numberOfPts, newSetPts, deCasteljauStepQueue, shellCountQueue = 1, iterateCount = 0;
                        // Running totals of polygons processed after each depth: 1, then 1 + 2,
                        // then 1 + 2 + 4, and so on. Reaching a total moves shellCountQueue to the
                        // next depth.
                        int[] dividedParts = { 0, 1, 3, 7, 15, 31 };
                        foreach (PointF pt in ptList_)
                        {
                            MPpts.Add(pt);
                        }
                        if (trackBarK.Value > 1)
                        {
                            MPptQueueIterate.Enqueue(MPpts);
                        }
                        else
                        {
                            MPpRC.Add(MPpts);
                        }
                        while (MPptQueueIterate.Count > 0)
                        {
                            MPpts = new List<PointF>();
                            MPpts = MPptQueueIterate.Dequeue();
                            numberOfPts = MPpts.Count;
                            // Same layout as the NLI triangle: numberOfPts ends as the triangle
                            // size, and newSetPts marks where each level starts.
                            newSetPts = MPpts.Count + (MPpts.Count - 1);
                            deCasteljauStepQueue = 1;
                            MPptsShell.Clear();
                            MPptsBlank.Clear();
                            foreach (PointF pt in MPpts)
                            {
                                MPptsShell.Add(pt);
                            }
                            for (int j = MPpts.Count - 1; j > 0; --j)
                            {
                                numberOfPts += j;
                            }
                            // Same level stepping as the NLI branch, with deCasteljauStepQueue as
                            // the level counter. tMid is fixed at 0.5, so each new point is a
                            // midpoint.
                            for (int j = MPpts.Count; j < numberOfPts; ++j)
                            {
                                if (j == newSetPts)
                                {
                                    ++deCasteljauStepQueue;
                                    newSetPts += MPpts.Count - deCasteljauStepQueue;
                                    MPptsBlank.Clear();
                                }
                                pt_.X = (1 - tMid) * MPptsShell[j - (MPpts.Count - (deCasteljauStepQueue - 1))].X + tMid * MPptsShell[j - (MPpts.Count - deCasteljauStepQueue)].X;
                                pt_.Y = (1 - tMid) * MPptsShell[j - (MPpts.Count - (deCasteljauStepQueue - 1))].Y + tMid * MPptsShell[j - (MPpts.Count - deCasteljauStepQueue)].Y;
                                MPptsShell.Add(pt_);
                                MPptsBlank.Add(pt_);
                            }
                            MPpC = new List<PointF>();
                            deCasteljauStepQueue = 0;
                            newSetPts = 0;
                            // Left half: the first point of every level, at indices 0, m, m +
                            // (m-1) and so on. For m = 4 that is 0, 4, 7, 9.
                            for (int j = 0; j < MPpts.Count; ++j)
                            {
                                MPpC.Add(MPptsShell[newSetPts]);
                                newSetPts += MPpts.Count - deCasteljauStepQueue;
                                ++deCasteljauStepQueue;
                            }
                            // Halves above the drawing depth go back into the queue to be split
                            // again. Halves at the drawing depth are kept for drawing.
                            if (shellCountQueue < trackBarK.Value - 1)
                            {
                                MPptQueueIterate.Enqueue(MPpC);
                            }
                            else if (shellCountQueue == trackBarK.Value - 1 || shellCountQueue == trackBarK.Value)
                            {
                                MPpRC.Add(MPpC);
                            }
                            MPpC = new List<PointF>();
                            // Right half: the last point of every level, walked from the apex back
                            // to the last control point. For m = 4 that is 9, 8, 6, 3.
                            deCasteljauStepQueue = MPpts.Count - 1;
                            newSetPts = numberOfPts - 1;
                            for (int j = 0; j < MPpts.Count; ++j)
                            {
                                MPpC.Add(MPptsShell[newSetPts]);
                                newSetPts -= MPpts.Count - deCasteljauStepQueue;
                                --deCasteljauStepQueue;
                            }
                            if (shellCountQueue < trackBarK.Value - 1)
                            {
                                MPptQueueIterate.Enqueue(MPpC);
                            }
                            else if (shellCountQueue == trackBarK.Value - 1 || shellCountQueue == trackBarK.Value)
                            {
                                MPpRC.Add(MPpC);
                            }
                            ++iterateCount;
                            // Once the running count reaches the total for the current depth, the
                            // next dequeued polygon is one level deeper. For K = 3, depth becomes
                            // 2 after one polygon and 3 after three, and the queue is then empty.
                            // The bound of 5 keeps the index inside dividedParts.
                            if (shellCountQueue < 5 && iterateCount == dividedParts[shellCountQueue])
                            {
                                ++shellCountQueue;
                            }
                        }
                        // Each piece is drawn as its own polyline. A left half and its right half
                        // share the apex point, so the pieces join end to end.
                        if (checkBoxShowCurve.Checked)
                        {
                            foreach (List<PointF> ptFir in MPpRC)
                            {
                                PointF[] pts = ptFir.ToArray();
                                color_ = Color.LightPink;
                                pen_.Color = color_;
                                pen_.Width = 3.0f;
                                graphics_.DrawLines(pen_, pts);
                            }
                        }
                        MPptsShell.Clear();
                        MPptsBlank.Clear();
                        MPpts.Clear();
                        MPpRC.Clear();
                        MPpC.Clear();
                        break;
                    // The Polynomial class recomputes its divided-difference data from ptList_ on
                    // every paint. ComputeNewtonForm is then sampled for u from 0 to count - 1 in
                    // steps of T_STEP.
                    case Method.POLYNOMIAL:
                        if (checkBoxShowCurve.Checked)
                        {
                            polynomial_.ComputeDivDiffCoefLists(ptList_);
                            for (float u = 0; u <= ptList_.Count - 1; u += T_STEP)
                            {
                                curveList_.Add(polynomial_.ComputeNewtonForm(ptList_, u));
                            }
                            PointF[] pts = curveList_.ToArray();
                            color_ = Color.LightBlue;
                            pen_.Color = color_;
                            pen_.Width = 3.0f;
                            graphics_.DrawLines(pen_, pts);
                            curveList_.Clear();
                        }
                        break;
                    // ComputeMatricies is rerun on every paint before ComputeSpline is sampled
                    // over the same u range as the polynomial branch.
                    case Method.SPLINE:
                        if (checkBoxShowCurve.Checked)
                        {
                            spline_.ComputeMatricies(ptList_);
                            for (float u = 0; u <= ptList_.Count - 1; u += T_STEP)
                            {
                                curveList_.Add(spline_.ComputeSpline(ptList_, u));
                            }
                            PointF[] pts = curveList_.ToArray();
                            color_ = Color.LightBlue;
                            pen_.Color = color_;
                            pen_.Width = 3.0f;
                            graphics_.DrawLines(pen_, pts);
                            curveList_.Clear();
                        }
                        break;
                    // Draws the B-spline of degree d, taken from the d track bar, with de Boor's
                    // algorithm. It needs count + d + 2 integer knots in textBoxKnot. For 4 points
                    // and d = 3 that is 9 knots, 0 through 8 by default.
                    case Method.BSPLINE:
                        int degree = trackBarD.Value;
                        int intervalCount = ptList_.Count + degree + 1;
                        // points[r, j] is de Boor level r at index j, and row 0 holds the control
                        // points.
                        PointF[,] points = new PointF[degree + 1, ptList_.Count + 1];
                        List<PointF> BSpts = new List<PointF>();
                        // t is in knot units. The track bar range is set in hundredths, so a value
                        // of 350 gives t = 3.5.
                        t = trackBarT.Value / 100f;
                        List<int> knotSequence = new List<int>();
                        // The text is split on single spaces. A trailing space leaves an empty
                        // last word, which is dropped below. A remaining word that is not an
                        // integer is left out of knotSequence.
                        string[] words = textBoxKnot.Text.Split(' ');
                        List<string> list = new List<string>();
                        int i = words.Length;
                        if (i > 1)
                        {
                            if (words[i - 1] == "")
                            {
                                i = i - 1;
                            }
                        }
                        for (int j = 0; j < i; j++)
                        {
                            list.Add(words[j]);
                        }
                        // A knot sequence of the wrong length leaves knotSequence empty, and one
                        // with a word that is not an integer leaves it short. The guard below then
                        // skips drawing.
                        if (i == intervalCount + 1)
                        {
                            int knot;
                            for (int j = 0; j <= intervalCount; ++j)
                            {
                                if (int.TryParse(list[j], out knot))
                                {
                                    knotSequence.Add(knot);
                                }
                            }
                        }
                        // Drawing needs more points than the degree, and a knot list with every
                        // word parsed.
                        if (ptList_.Count > degree && knotSequence.Count == intervalCount + 1)
                        {
                            for (int j = 0; j < ptList_.Count; ++j)
                            {
                                points[0, j] = ptList_[j];
                            }
                            // Spans run for i0 from d to count - 1, so the curve covers knots d
                            // through count. For 4 points and d = 3, only the span from knot 3 to
                            // knot 4 is drawn.
                            for (int i0 = degree; i0 < intervalCount - degree - 1; ++i0)
                            {
                                // A repeated knot gives a span of zero length. It adds no curve,
                                // and its divisor below would be zero.
                                if (knotSequence[i0] == knotSequence[i0 + 1])
                                {
                                    continue;
                                }
                                for (float i_knot = knotSequence[i0]; i_knot <= knotSequence[i0 + 1]; i_knot += T_STEP)
                                {
                                    // De Boor recursion: level r blends points[r-1, j-1] and
                                    // points[r-1, j] by where i_knot falls between knot j and knot
                                    // j+degree-r+1. With non-decreasing knots that range holds
                                    // the span, so the divisor is not zero.
                                    for (int r = 1; r <= degree; ++r)
                                    {
                                        for (int j = i0 - degree + r; j <= i0; ++j)
                                        {
                                            pt_.X = ((i_knot - knotSequence[j]) / (knotSequence[j + degree - (r - 1)] - knotSequence[j])) * points[r - 1, j].X
                                                + ((knotSequence[j + degree - (r - 1)] - i_knot) / (knotSequence[j + degree - (r - 1)] - knotSequence[j])) * points[r - 1, j - 1].X;
                                            pt_.Y = ((i_knot - knotSequence[j]) / (knotSequence[j + degree - (r - 1)] - knotSequence[j])) * points[r - 1, j].Y
                                                + ((knotSequence[j + degree - (r - 1)] - i_knot) / (knotSequence[j + degree - (r - 1)] - knotSequence[j])) * points[r - 1, j - 1].Y;
                                            points[r, j] = pt_;
                                        }
                                    }

                                    // points[d, i0] is the curve point at i_knot.
                                    BSpts.Add(points[degree, i0]);
                                    if (checkBoxShowPoints.Checked && Math.Abs(i_knot - t) < T_STEP)
                                    {
                                        // LightBlue when t sits at the middle of its range, which
                                        // is where the handlers place it, and LightGray otherwise.
                                        if (trackBarT.Value == (trackBarT.Maximum - trackBarT.Minimum) / 2 + trackBarT.Minimum)
                                        {
                                            color_ = Color.LightBlue;
                                        }
                                        else
                                        {
                                            color_ = Color.LightGray;
                                        }
                                        graphics_.FillEllipse(new SolidBrush(color_), points[degree, i0].X - 5, points[degree, i0].Y - 5, 10, 10);
                                    }
                                }
                                
                            }
                            
                            // DrawLines needs two points, which spans of zero length alone do not give.
                            if (checkBoxShowCurve.Checked && BSpts.Count > 1)
                            {
                                PointF[] bspline = BSpts.ToArray();
                                color_ = Color.LightPink;
                                pen_.Color = color_;
                                pen_.Width = 3.0f;
                                graphics_.DrawLines(pen_, bspline);
                            }
                            BSpts.Clear();
                        }
                        break;
                    default:
                        break;
                }
            }
            // Markers are drawn last so they sit on top: a green disc PT_SIZE wide, centred on the
            // point, with a black outline. The 10-pixel offsets are half of PT_SIZE.
            if (checkBoxShowPoints.Checked)
            {
                foreach (PointF pt in ptList_)
                {
                    color_ = Color.LightGreen;
                    graphics_.FillEllipse(new SolidBrush(color_), pt.X - 10, pt.Y - 10, PT_SIZE, PT_SIZE);
                    color_ = Color.Black;
                    pen_.Color = color_;
                    pen_.Width = 2.0f;
                    graphics_.DrawEllipse(pen_, pt.X - 10, pt.Y - 10, PT_SIZE, PT_SIZE);
                }
            }
        }
        /// <summary>
        /// Appends the clicked location when Add Points is checked. Refreshing checkBoxAdd runs
        /// checkBoxAdd_Paint, which disables adding once MAXIMUM_PTS points exist. In B-spline mode
        /// the new count changes intervalCount, so the t range and the knot text are rebuilt. The
        /// text is cleared first so that RefreshKnotSequence writes 0 through intervalCount.
        /// </summary>
        private void panel1_MouseClick(object sender, MouseEventArgs e)
        {
            pt_ = e.Location;
            if (checkBoxAdd.Checked)
            {
                ptList_.Add(pt_);
                checkBoxAdd.Refresh();
                if (part_ == Part.BSPLINE)
                {
                    int degree = trackBarD.Value;
                    int intervalCount = ptList_.Count + degree + 1;
                    // For 5 points and d = 3: intervalCount = 9, the range is 300 to 500, and the
                    // value is 400, so t starts at 4.0.
                    trackBarT.Minimum = degree * 100;
                    trackBarT.Maximum = (intervalCount - degree - 1) * 100;
                    trackBarT.Value = (trackBarT.Maximum - trackBarT.Minimum) / 2 + trackBarT.Minimum;
                    textBoxKnot.ResetText();
                    RefreshKnotSequence();
                }
            }
            panel1.Refresh();
        }
        /// <summary>
        /// Finds the point under the cursor for dragging; presses are ignored while adding points.
        /// The hit area is the open 20 by 20 square around each point. ptToMove_ counts the points
        /// before the first hit, and once ptMove_ is true later points leave it alone, so
        /// overlapping markers pick the earliest in ptList_.
        /// </summary>
        private void panel1_MouseDown(object sender, MouseEventArgs e)
        {
            pt_ = e.Location;
            if (!checkBoxAdd.Checked)
            {
                foreach (PointF point in ptList_)
                {
                    if ((pt_.X > point.X - 10) && (pt_.X < point.X + 10) && (pt_.Y > point.Y - 10) && (pt_.Y < point.Y + 10))
                    {
                        ptMove_ = true;
                    }
                    else if (!ptMove_)
                    {
                        ++ptToMove_;
                    }
                }
            }
        }
        /// <summary>
        /// Ends any drag and resets the index, so the next press counts from 0.
        /// </summary>
        private void panel1_MouseUp(object sender, MouseEventArgs e)
        {
            ptMove_ = false;
            ptToMove_ = 0;
        }
        /// <summary>
        /// Replaces the dragged point in place. Removing and then inserting at the same index keeps
        /// the curve order of ptList_.
        /// </summary>
        private void panel1_MouseMove(object sender, MouseEventArgs e)
        {
            pt_ = e.Location;
            if (ptMove_)
            {
                ptList_.RemoveAt(ptToMove_);
                ptList_.Insert(ptToMove_, pt_);
                panel1.Refresh();
            }
        }
        /// <summary>
        /// Enforces the point cap whenever the checkbox repaints. At exactly MAXIMUM_PTS it
        /// unchecks and disables Add Points; below the cap it enables it again. The handlers that
        /// add or clear points refresh the checkbox so this runs.
        /// </summary>
        private void checkBoxAdd_Paint(object sender, PaintEventArgs e)
        {
            if (ptList_.Count == MAXIMUM_PTS)
            {
                checkBoxAdd.CheckState = CheckState.Unchecked;
                checkBoxAdd.Enabled = false;
            }
            else if (ptList_.Count < MAXIMUM_PTS && !checkBoxAdd.Enabled)
            {
                checkBoxAdd.Enabled = true;
            }
        }
        /// <summary>
        /// Removes all points and checks Add Points, so the next clicks start a new set. The knot
        /// text is cleared and regenerated for zero points, which gives d + 2 knots starting from
        /// 0.
        /// </summary>
        private void buttonClear_Click(object sender, EventArgs e)
        {
            ptList_.Clear();
            checkBoxAdd.CheckState = CheckState.Checked;
            checkBoxAdd.Refresh();
            textBoxKnot.ResetText();
            RefreshKnotSequence();
            panel1.Refresh();
        }
        /// <summary>
        /// Brings the typed knot list to the needed length and repaints with it.
        /// </summary>
        private void buttonKnot_Click(object sender, EventArgs e)
        {
            RefreshKnotSequence();
            panel1.Refresh();
        }
        /// <summary>
        /// Brings textBoxKnot to exactly intervalCount + 1 space-separated words. Empty text
        /// becomes 0, 1, ..., intervalCount; a short list is extended by counting up from its last
        /// value; a long list is cut. A trailing empty word left by a final space is not counted.
        /// </summary>
        private void RefreshKnotSequence()
        {
            int degree = trackBarD.Value;
            int intervalCount = ptList_.Count + degree + 1;
            string[] words = textBoxKnot.Text.Split(' ');
            List<string> list = new List<string>();
            int i = words.Length;
            if (i>1)
            {
                if(words[i-1]=="")
                {
                    i = i - 1;
                }
            }
            for (int j = 0; j < i; j++)
            {
                list.Add(words[j]);
            }
            // Splitting an empty string yields one empty word, so this case tests the text itself.
            if (textBoxKnot.Text == "")
            {
                string knots = "";
                for (int j = 0; j <= intervalCount; ++j)
                {
                    knots = knots + j + " ";
                }
                textBoxKnot.Text = knots;
            }
            else if (i <= intervalCount)
            {
                textBoxKnot.ResetText();
                foreach (string word in list)
                {
                    textBoxKnot.Text += word + " ";
                }
                string knots = "";
                // A last word that is not an integer counts as 0.
                int e;
                int.TryParse(list[i-1], out e);
                ++e;
                for (int j = i; j <= intervalCount; ++j)
                {
                    knots = knots + e + " ";
                    ++e;
                }
                textBoxKnot.Text += knots;
            }
            else if (i > intervalCount)
            {
                textBoxKnot.ResetText();
                for (int j = 0; j <= intervalCount; ++j)
                {
                    textBoxKnot.Text += list[j] + " ";
                }
            }
            textBoxKnot.Refresh();
        }
        /// <summary>
        /// Runs whenever Checked changes, in either direction, and does not read Checked. Setting
        /// trackBarT.Value repaints through its ValueChanged handler when the value changes. In
        /// Bezier mode the range is 0 to 100, so 50 means t = 0.5.
        /// </summary>
        private void rbNLI_CheckedChanged(object sender, EventArgs e)
        {
            method_ = Method.NLI;
            labelT.Visible = true;
            trackBarT.Value = 50;
            trackBarT.Visible = true;
            trackBarT.Refresh();
            labelK.Visible = false;
            trackBarK.Visible = false;
            checkBoxShowShells.Visible = true;
            checkBoxShowShells.Refresh();
            panel1.Refresh();
        }
        /// <summary>
        /// Like the NLI handler, but it hides Show Shells because the Bernstein branch draws no
        /// shells.
        /// </summary>
        private void rbBB_CheckedChanged(object sender, EventArgs e)
        {
            method_ = Method.BB;
            labelT.Visible = true;
            trackBarT.Value = 50;
            trackBarT.Visible = true;
            trackBarT.Refresh();
            labelK.Visible = false;
            trackBarK.Visible = false;
            checkBoxShowShells.Visible = false;
            panel1.Refresh();
        }
        /// <summary>
        /// Switches to subdivision: the t controls are hidden and k is reset to 6, the deepest
        /// level, which draws 32 pieces.
        /// </summary>
        private void rbMidpoint_CheckedChanged(object sender, EventArgs e)
        {
            method_ = Method.MIDPOINT;
            labelT.Visible = false;
            trackBarT.Visible = false;
            labelK.Visible = true;
            trackBarK.Value = 6;
            trackBarK.Visible = true;
            trackBarK.Refresh();
            checkBoxShowShells.Visible = false;
            panel1.Refresh();
        }

        /// <summary>
        /// Neither interpolating curve uses t, k or shells, so those controls are hidden.
        /// </summary>
        private void radioButtonPolynomial_CheckedChanged(object sender, EventArgs e)
        {
            method_ = Method.POLYNOMIAL;
            labelT.Visible = false;
            trackBarT.Visible = false;
            labelK.Visible = false;
            trackBarK.Visible = false;
            checkBoxShowShells.Visible = false;
            panel1.Refresh();
        }

        /// <summary>
        /// Same control layout as the polynomial choice; only method_ differs.
        /// </summary>
        private void radioButtonSpline_CheckedChanged(object sender, EventArgs e)
        {
            method_ = Method.SPLINE;
            labelT.Visible = false;
            trackBarT.Visible = false;
            labelK.Visible = false;
            trackBarK.Visible = false;
            checkBoxShowShells.Visible = false;
            panel1.Refresh();
        }

        /// <summary>
        /// Empties the polynomial's divided-difference lists and the point list when the window
        /// closes.
        /// </summary>
        private void Form1_FormClosed(object sender, FormClosedEventArgs e)
        {
            polynomial_.ClearDivDiffCoefLists();
            ptList_.Clear();
            graphics_.Dispose();
        }

        /// <summary>
        /// Shared by all four Show checkboxes. Paint reads their Checked state directly.
        /// </summary>
        private void checkBoxShow_CheckedChanged(object sender, EventArgs e)
        {
            panel1.Refresh();
        }

        /// <summary>
        /// Shared by the t and k track bars. Paint reads their values directly.
        /// </summary>
        private void trackBar_ValueChanged(object sender, EventArgs e)
        {
            panel1.Refresh();
        }

        /// <summary>
        /// The degree changes intervalCount, so the t range is rebuilt as in panel1_MouseClick and
        /// the knot text goes back to the default 0 through intervalCount. For 4 points and d = 2:
        /// intervalCount = 7, and t runs from 200 to 400, starting at 300.
        /// </summary>
        private void trackBarD_ValueChanged(object sender, EventArgs e)
        {
            int degree = trackBarD.Value;
            int intervalCount = ptList_.Count + degree + 1;
            trackBarT.Minimum = degree * 100;
            trackBarT.Maximum = (intervalCount - degree - 1) * 100;
            trackBarT.Value = (trackBarT.Maximum - trackBarT.Minimum) / 2 + trackBarT.Minimum;
            textBoxKnot.ResetText();
            RefreshKnotSequence();
            panel1.Refresh();
        }

        /// <summary>
        /// Shows the Bezier controls and hides those of the other two modes. The t range returns to
        /// 0 to 100 before Value is set to 50. B-spline mode can leave the range at, for example,
        /// 300 to 400, where 50 would be out of range.
        /// </summary>
        private void bezierCurvesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            bezierCurvesToolStripMenuItem.CheckState = CheckState.Checked;
            splinesToolStripMenuItem.CheckState = CheckState.Unchecked;
            bSplinesToolStripMenuItem.CheckState = CheckState.Unchecked;
            part_ = Part.BEZIER;
            // method_ is set here as well. rbNLI starts checked, and if it is still checked,
            // PerformClick below leaves Checked unchanged and rbNLI_CheckedChanged does not run.
            method_ = Method.NLI;
            rbNLI.Visible = true;
            rbBB.Visible = true;
            rbMidpoint.Visible = true;
            labelT.Visible = true;
            trackBarT.Visible = true;
            checkBoxShowLines.Visible = true;
            checkBoxShowShells.Visible = true;
            rbNLI.Enabled = true;
            rbBB.Enabled = true;
            rbMidpoint.Enabled = true;
            labelT.Enabled = true;
            trackBarT.Enabled = true;
            labelK.Enabled = true;
            trackBarK.Enabled = true;
            checkBoxShowLines.Enabled = true;
            checkBoxShowShells.Enabled = true;
            radioButtonPolynomial.Visible = false;
            radioButtonSpline.Visible = false;
            radioButtonPolynomial.Enabled = false;
            radioButtonSpline.Enabled = false;
            labelD.Visible = false;
            trackBarD.Visible = false;
            labelD.Enabled = false;
            trackBarD.Enabled = false;
            textBoxKnot.Visible = false;
            textBoxKnot.Enabled = false;
            buttonKnot.Visible = false;
            buttonKnot.Enabled = false;
            trackBarT.Minimum = 0;
            trackBarT.Maximum = 100;
            trackBarT.Value = 50;
            rbNLI.PerformClick();
            Refresh();
            panel1.Refresh();
        }

        /// <summary>
        /// Shows only the Polynomial and Spline choices. method_ is set directly for the same
        /// reason as in Bezier mode, since radioButtonPolynomial starts checked.
        /// </summary>
        private void splinesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            bezierCurvesToolStripMenuItem.CheckState = CheckState.Unchecked;
            splinesToolStripMenuItem.CheckState = CheckState.Checked;
            bSplinesToolStripMenuItem.CheckState = CheckState.Unchecked;
            part_ = Part.SPLINE;
            method_ = Method.POLYNOMIAL;
            rbNLI.Visible = false;
            rbBB.Visible = false;
            rbMidpoint.Visible = false;
            labelT.Visible = false;
            trackBarT.Visible = false;
            labelK.Visible = false;
            trackBarK.Visible = false;
            checkBoxShowLines.Visible = false;
            checkBoxShowShells.Visible = false;
            rbNLI.Enabled = false;
            rbBB.Enabled = false;
            rbMidpoint.Enabled = false;
            labelT.Enabled = false;
            trackBarT.Enabled = false;
            labelK.Enabled = false;
            trackBarK.Enabled = false;
            checkBoxShowLines.Enabled = false;
            checkBoxShowShells.Enabled = false;
            radioButtonPolynomial.Visible = true;
            radioButtonSpline.Visible = true;
            radioButtonPolynomial.Enabled = true;
            radioButtonSpline.Enabled = true;
            labelD.Visible = false;
            trackBarD.Visible = false;
            labelD.Enabled = false;
            trackBarD.Enabled = false;
            textBoxKnot.Visible = false;
            textBoxKnot.Enabled = false;
            buttonKnot.Visible = false;
            buttonKnot.Enabled = false;
            trackBarT.Minimum = 0;
            trackBarT.Maximum = 100;
            trackBarT.Value = 50;
            radioButtonPolynomial.PerformClick();
            Refresh();
            panel1.Refresh();
        }

        /// <summary>
        /// Shows the t, d and knot controls. trackBarD and labelD share the position of trackBarK
        /// and labelK, so each mode shows at most one of the two pairs. The t range and default
        /// knots are rebuilt for the current point count. For the four seed points and d = 3, t
        /// runs from 300 to 400 starting at 350, and the knots are 0 through 8.
        /// </summary>
        private void bSplinesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            bezierCurvesToolStripMenuItem.CheckState = CheckState.Unchecked;
            splinesToolStripMenuItem.CheckState = CheckState.Unchecked;
            bSplinesToolStripMenuItem.CheckState = CheckState.Checked;
            part_ = Part.BSPLINE;
            rbNLI.Visible = false;
            rbBB.Visible = false;
            rbMidpoint.Visible = false;
            labelK.Visible = false;
            trackBarK.Visible = false;
            rbNLI.Enabled = false;
            rbBB.Enabled = false;
            rbMidpoint.Enabled = false;
            labelK.Enabled = false;
            trackBarK.Enabled = false;
            radioButtonPolynomial.Visible = false;
            radioButtonSpline.Visible = false;
            radioButtonPolynomial.Enabled = false;
            radioButtonSpline.Enabled = false;
            labelT.Visible = true;
            trackBarT.Visible = true;
            labelD.Visible = true;
            trackBarD.Visible = true;
            checkBoxShowLines.Visible = true;
            checkBoxShowShells.Visible = true;
            checkBoxShowLines.Enabled = true;
            checkBoxShowShells.Enabled = true;
            labelT.Enabled = true;
            trackBarT.Enabled = true;
            labelD.Enabled = true;
            trackBarD.Enabled = true;
            textBoxKnot.Visible = true;
            textBoxKnot.Enabled = true;
            buttonKnot.Visible = true;
            buttonKnot.Enabled = true;
            int degree = trackBarD.Value;
            int intervalCount = ptList_.Count + degree + 1;
            trackBarT.Minimum = degree * 100;
            trackBarT.Maximum = (intervalCount - degree - 1) * 100;
            trackBarT.Value = (trackBarT.Maximum - trackBarT.Minimum) / 2 + trackBarT.Minimum;
            string knots = "";
            for (int j = 0; j <= intervalCount; ++j)
            {
                knots = knots + j + " ";
            }
            textBoxKnot.Text = knots;
            method_ = Method.BSPLINE;
            Refresh();
            panel1.Refresh();
        }
    }
}

namespace project3
{
    partial class Form1
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new project3.DoubleBufferPanel();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.partToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.bezierCurvesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.splinesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.bSplinesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.checkBoxAdd = new System.Windows.Forms.CheckBox();
            this.buttonClear = new System.Windows.Forms.Button();
            this.rbNLI = new System.Windows.Forms.RadioButton();
            this.rbBB = new System.Windows.Forms.RadioButton();
            this.rbMidpoint = new System.Windows.Forms.RadioButton();
            this.radioButtonPolynomial = new System.Windows.Forms.RadioButton();
            this.radioButtonSpline = new System.Windows.Forms.RadioButton();
            this.checkBoxShowPoints = new System.Windows.Forms.CheckBox();
            this.checkBoxShowLines = new System.Windows.Forms.CheckBox();
            this.checkBoxShowShells = new System.Windows.Forms.CheckBox();
            this.checkBoxShowCurve = new System.Windows.Forms.CheckBox();
            this.labelT = new System.Windows.Forms.Label();
            this.labelK = new System.Windows.Forms.Label();
            this.labelD = new System.Windows.Forms.Label();
            this.trackBarT = new System.Windows.Forms.TrackBar();
            this.trackBarK = new System.Windows.Forms.TrackBar();
            this.trackBarD = new System.Windows.Forms.TrackBar();
            this.textBoxKnot = new System.Windows.Forms.TextBox();
            this.buttonKnot = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            this.menuStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarT)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarK)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarD)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.SystemColors.Window;
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.menuStrip1);
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(1014, 600);
            this.panel1.TabIndex = 0;
            this.panel1.Paint += new System.Windows.Forms.PaintEventHandler(this.panel1_Paint);
            this.panel1.MouseMove += new System.Windows.Forms.MouseEventHandler(this.panel1_MouseMove);
            this.panel1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.panel1_MouseClick);
            this.panel1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.panel1_MouseDown);
            this.panel1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.panel1_MouseUp);
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.partToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(1012, 24);
            this.menuStrip1.TabIndex = 0;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // partToolStripMenuItem
            // 
            this.partToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.bezierCurvesToolStripMenuItem,
            this.splinesToolStripMenuItem,
            this.bSplinesToolStripMenuItem});
            this.partToolStripMenuItem.Name = "partToolStripMenuItem";
            this.partToolStripMenuItem.Size = new System.Drawing.Size(40, 20);
            this.partToolStripMenuItem.Text = "Part";
            // 
            // bezierCurvesToolStripMenuItem
            // 
            this.bezierCurvesToolStripMenuItem.Name = "bezierCurvesToolStripMenuItem";
            this.bezierCurvesToolStripMenuItem.Size = new System.Drawing.Size(144, 22);
            this.bezierCurvesToolStripMenuItem.Text = "Bezier Curves";
            this.bezierCurvesToolStripMenuItem.Click += new System.EventHandler(this.bezierCurvesToolStripMenuItem_Click);
            // 
            // splinesToolStripMenuItem
            // 
            this.splinesToolStripMenuItem.Name = "splinesToolStripMenuItem";
            this.splinesToolStripMenuItem.Size = new System.Drawing.Size(144, 22);
            this.splinesToolStripMenuItem.Text = "Splines";
            this.splinesToolStripMenuItem.Click += new System.EventHandler(this.splinesToolStripMenuItem_Click);
            // 
            // bSplinesToolStripMenuItem
            // 
            this.bSplinesToolStripMenuItem.Name = "bSplinesToolStripMenuItem";
            this.bSplinesToolStripMenuItem.Size = new System.Drawing.Size(144, 22);
            this.bSplinesToolStripMenuItem.Text = "B-Splines";
            this.bSplinesToolStripMenuItem.Click += new System.EventHandler(this.bSplinesToolStripMenuItem_Click);
            // 
            // checkBoxAdd
            // 
            this.checkBoxAdd.AutoSize = true;
            this.checkBoxAdd.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkBoxAdd.Location = new System.Drawing.Point(50, 705);
            this.checkBoxAdd.Name = "checkBoxAdd";
            this.checkBoxAdd.Size = new System.Drawing.Size(92, 20);
            this.checkBoxAdd.TabIndex = 3;
            this.checkBoxAdd.Text = "Add Points";
            this.checkBoxAdd.UseVisualStyleBackColor = true;
            this.checkBoxAdd.Paint += new System.Windows.Forms.PaintEventHandler(this.checkBoxAdd_Paint);
            // 
            // buttonClear
            // 
            this.buttonClear.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonClear.Location = new System.Drawing.Point(419, 691);
            this.buttonClear.Name = "buttonClear";
            this.buttonClear.Size = new System.Drawing.Size(117, 46);
            this.buttonClear.TabIndex = 4;
            this.buttonClear.Text = "Clear";
            this.buttonClear.UseVisualStyleBackColor = true;
            this.buttonClear.Click += new System.EventHandler(this.buttonClear_Click);
            // 
            // rbNLI
            // 
            this.rbNLI.AutoSize = true;
            this.rbNLI.Checked = true;
            this.rbNLI.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbNLI.Location = new System.Drawing.Point(12, 606);
            this.rbNLI.Name = "rbNLI";
            this.rbNLI.Size = new System.Drawing.Size(76, 20);
            this.rbNLI.TabIndex = 1;
            this.rbNLI.TabStop = true;
            this.rbNLI.Text = "NLI-form";
            this.rbNLI.UseVisualStyleBackColor = true;
            this.rbNLI.Visible = false;
            this.rbNLI.CheckedChanged += new System.EventHandler(this.rbNLI_CheckedChanged);
            // 
            // rbBB
            // 
            this.rbBB.AutoSize = true;
            this.rbBB.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbBB.Location = new System.Drawing.Point(12, 632);
            this.rbBB.Name = "rbBB";
            this.rbBB.Size = new System.Drawing.Size(74, 20);
            this.rbBB.TabIndex = 2;
            this.rbBB.Text = "BB-form";
            this.rbBB.UseVisualStyleBackColor = true;
            this.rbBB.Visible = false;
            this.rbBB.CheckedChanged += new System.EventHandler(this.rbBB_CheckedChanged);
            // 
            // rbMidpoint
            // 
            this.rbMidpoint.AutoSize = true;
            this.rbMidpoint.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbMidpoint.Location = new System.Drawing.Point(12, 658);
            this.rbMidpoint.Name = "rbMidpoint";
            this.rbMidpoint.Size = new System.Drawing.Size(150, 20);
            this.rbMidpoint.TabIndex = 3;
            this.rbMidpoint.Text = "Midpoint Subdivision";
            this.rbMidpoint.UseVisualStyleBackColor = true;
            this.rbMidpoint.Visible = false;
            this.rbMidpoint.CheckedChanged += new System.EventHandler(this.rbMidpoint_CheckedChanged);
            // 
            // radioButtonPolynomial
            // 
            this.radioButtonPolynomial.AutoSize = true;
            this.radioButtonPolynomial.Checked = true;
            this.radioButtonPolynomial.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.radioButtonPolynomial.Location = new System.Drawing.Point(24, 619);
            this.radioButtonPolynomial.Name = "radioButtonPolynomial";
            this.radioButtonPolynomial.Size = new System.Drawing.Size(93, 20);
            this.radioButtonPolynomial.TabIndex = 1;
            this.radioButtonPolynomial.TabStop = true;
            this.radioButtonPolynomial.Text = "Polynomial";
            this.radioButtonPolynomial.UseVisualStyleBackColor = true;
            this.radioButtonPolynomial.CheckedChanged += new System.EventHandler(this.radioButtonPolynomial_CheckedChanged);
            // 
            // radioButtonSpline
            // 
            this.radioButtonSpline.AutoSize = true;
            this.radioButtonSpline.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.radioButtonSpline.Location = new System.Drawing.Point(24, 645);
            this.radioButtonSpline.Name = "radioButtonSpline";
            this.radioButtonSpline.Size = new System.Drawing.Size(64, 20);
            this.radioButtonSpline.TabIndex = 2;
            this.radioButtonSpline.TabStop = true;
            this.radioButtonSpline.Text = "Spline";
            this.radioButtonSpline.UseVisualStyleBackColor = true;
            this.radioButtonSpline.CheckedChanged += new System.EventHandler(this.radioButtonSpline_CheckedChanged);
            // 
            // checkBoxShowPoints
            // 
            this.checkBoxShowPoints.AutoSize = true;
            this.checkBoxShowPoints.Checked = true;
            this.checkBoxShowPoints.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxShowPoints.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkBoxShowPoints.Location = new System.Drawing.Point(890, 664);
            this.checkBoxShowPoints.Name = "checkBoxShowPoints";
            this.checkBoxShowPoints.Size = new System.Drawing.Size(100, 20);
            this.checkBoxShowPoints.TabIndex = 5;
            this.checkBoxShowPoints.Text = "Show Points";
            this.checkBoxShowPoints.UseVisualStyleBackColor = true;
            this.checkBoxShowPoints.CheckedChanged += new System.EventHandler(this.checkBoxShow_CheckedChanged);
            // 
            // checkBoxShowLines
            // 
            this.checkBoxShowLines.AutoSize = true;
            this.checkBoxShowLines.Checked = true;
            this.checkBoxShowLines.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxShowLines.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkBoxShowLines.Location = new System.Drawing.Point(890, 610);
            this.checkBoxShowLines.Name = "checkBoxShowLines";
            this.checkBoxShowLines.Size = new System.Drawing.Size(95, 20);
            this.checkBoxShowLines.TabIndex = 11;
            this.checkBoxShowLines.Text = "Show Lines";
            this.checkBoxShowLines.UseVisualStyleBackColor = true;
            this.checkBoxShowLines.Visible = false;
            this.checkBoxShowLines.CheckedChanged += new System.EventHandler(this.checkBoxShow_CheckedChanged);
            // 
            // checkBoxShowShells
            // 
            this.checkBoxShowShells.AutoSize = true;
            this.checkBoxShowShells.Checked = true;
            this.checkBoxShowShells.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxShowShells.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkBoxShowShells.Location = new System.Drawing.Point(890, 637);
            this.checkBoxShowShells.Name = "checkBoxShowShells";
            this.checkBoxShowShells.Size = new System.Drawing.Size(100, 20);
            this.checkBoxShowShells.TabIndex = 12;
            this.checkBoxShowShells.Text = "Show Shells";
            this.checkBoxShowShells.UseVisualStyleBackColor = true;
            this.checkBoxShowShells.Visible = false;
            this.checkBoxShowShells.CheckedChanged += new System.EventHandler(this.checkBoxShow_CheckedChanged);
            // 
            // checkBoxShowCurve
            // 
            this.checkBoxShowCurve.AutoSize = true;
            this.checkBoxShowCurve.Checked = true;
            this.checkBoxShowCurve.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxShowCurve.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkBoxShowCurve.Location = new System.Drawing.Point(890, 691);
            this.checkBoxShowCurve.Name = "checkBoxShowCurve";
            this.checkBoxShowCurve.Size = new System.Drawing.Size(98, 20);
            this.checkBoxShowCurve.TabIndex = 6;
            this.checkBoxShowCurve.Text = "Show Curve";
            this.checkBoxShowCurve.UseVisualStyleBackColor = true;
            this.checkBoxShowCurve.CheckedChanged += new System.EventHandler(this.checkBoxShow_CheckedChanged);
            // 
            // labelT
            // 
            this.labelT.AutoSize = true;
            this.labelT.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelT.Location = new System.Drawing.Point(276, 610);
            this.labelT.Name = "labelT";
            this.labelT.Size = new System.Drawing.Size(11, 16);
            this.labelT.TabIndex = 5;
            this.labelT.Text = "t";
            this.labelT.Visible = false;
            // 
            // labelK
            // 
            this.labelK.AutoSize = true;
            this.labelK.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelK.Location = new System.Drawing.Point(276, 658);
            this.labelK.Name = "labelK";
            this.labelK.Size = new System.Drawing.Size(15, 16);
            this.labelK.TabIndex = 7;
            this.labelK.Text = "k";
            this.labelK.Visible = false;
            // 
            // labelD
            // 
            this.labelD.AutoSize = true;
            this.labelD.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelD.Location = new System.Drawing.Point(276, 658);
            this.labelD.Name = "labelD";
            this.labelD.Size = new System.Drawing.Size(16, 16);
            this.labelD.TabIndex = 7;
            this.labelD.Text = "d";
            this.labelD.Visible = false;
            // 
            // trackBarT
            // 
            this.trackBarT.Location = new System.Drawing.Point(293, 610);
            this.trackBarT.Maximum = 100;
            this.trackBarT.Name = "trackBarT";
            this.trackBarT.Size = new System.Drawing.Size(500, 45);
            this.trackBarT.TabIndex = 6;
            this.trackBarT.Value = 50;
            this.trackBarT.Visible = false;
            this.trackBarT.ValueChanged += new System.EventHandler(this.trackBar_ValueChanged);
            // 
            // trackBarK
            // 
            this.trackBarK.Location = new System.Drawing.Point(293, 658);
            this.trackBarK.Maximum = 6;
            this.trackBarK.Minimum = 1;
            this.trackBarK.Name = "trackBarK";
            this.trackBarK.Size = new System.Drawing.Size(500, 45);
            this.trackBarK.TabIndex = 8;
            this.trackBarK.Value = 6;
            this.trackBarK.Visible = false;
            this.trackBarK.ValueChanged += new System.EventHandler(this.trackBar_ValueChanged);
            // 
            // trackBarD
            // 
            this.trackBarD.Location = new System.Drawing.Point(293, 658);
            this.trackBarD.Maximum = 6;
            this.trackBarD.Minimum = 1;
            this.trackBarD.Name = "trackBarD";
            this.trackBarD.Size = new System.Drawing.Size(500, 45);
            this.trackBarD.TabIndex = 8;
            this.trackBarD.Value = 3;
            this.trackBarD.Visible = false;
            this.trackBarD.ValueChanged += new System.EventHandler(this.trackBarD_ValueChanged);
            // 
            // textBoxKnot
            // 
            this.textBoxKnot.Location = new System.Drawing.Point(50, 744);
            this.textBoxKnot.Name = "textBoxKnot";
            this.textBoxKnot.Size = new System.Drawing.Size(662, 20);
            this.textBoxKnot.TabIndex = 13;
            // 
            // buttonKnot
            // 
            this.buttonKnot.Location = new System.Drawing.Point(718, 741);
            this.buttonKnot.Name = "buttonKnot";
            this.buttonKnot.Size = new System.Drawing.Size(75, 23);
            this.buttonKnot.TabIndex = 14;
            this.buttonKnot.Text = "Enter Knot";
            this.buttonKnot.UseVisualStyleBackColor = true;
            this.buttonKnot.Click += new System.EventHandler(this.buttonKnot_Click);
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1004, 776);
            this.Controls.Add(this.buttonKnot);
            this.Controls.Add(this.textBoxKnot);
            this.Controls.Add(this.checkBoxShowCurve);
            this.Controls.Add(this.checkBoxShowPoints);
            this.Controls.Add(this.radioButtonPolynomial);
            this.Controls.Add(this.radioButtonSpline);
            this.Controls.Add(this.buttonClear);
            this.Controls.Add(this.checkBoxAdd);
            this.Controls.Add(this.trackBarT);
            this.Controls.Add(this.trackBarK);
            this.Controls.Add(this.trackBarD);
            this.Controls.Add(this.checkBoxShowShells);
            this.Controls.Add(this.checkBoxShowLines);
            this.Controls.Add(this.labelK);
            this.Controls.Add(this.rbMidpoint);
            this.Controls.Add(this.rbBB);
            this.Controls.Add(this.rbNLI);
            this.Controls.Add(this.labelT);
            this.Controls.Add(this.labelD);
            this.Controls.Add(this.panel1);
            this.DoubleBuffered = true;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.MainMenuStrip = this.menuStrip1;
            this.MaximizeBox = false;
            this.Name = "Form1";
            this.Text = "Jane Doe - Project3";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.Form1_FormClosed);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarT)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarK)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarD)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private DoubleBufferPanel panel1;
        private System.Windows.Forms.CheckBox checkBoxAdd;
        private System.Windows.Forms.Button buttonClear;
        private System.Windows.Forms.RadioButton rbNLI;
        private System.Windows.Forms.RadioButton rbBB;
        private System.Windows.Forms.RadioButton rbMidpoint;
        private System.Windows.Forms.RadioButton radioButtonPolynomial;
        private System.Windows.Forms.RadioButton radioButtonSpline;
        private System.Windows.Forms.CheckBox checkBoxShowPoints;
        private System.Windows.Forms.CheckBox checkBoxShowLines;
        private System.Windows.Forms.CheckBox checkBoxShowShells;
        private System.Windows.Forms.CheckBox checkBoxShowCurve;
        private System.Windows.Forms.Label labelT;
        private System.Windows.Forms.Label labelK;
        private System.Windows.Forms.Label labelD;
        private System.Windows.Forms.TrackBar trackBarT;
        private System.Windows.Forms.TrackBar trackBarK;
        private System.Windows.Forms.TrackBar trackBarD;
        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem partToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem bezierCurvesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem splinesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem bSplinesToolStripMenuItem;
        private System.Windows.Forms.TextBox textBoxKnot;
        private System.Windows.Forms.Button buttonKnot;
    }
}

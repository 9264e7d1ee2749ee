/*
 * Runs an ExcelConverter operation behind a small window with a progress bar and a status label.
 * Main passes two command-line arguments: the first picks Export or Import by matching a decoded
 * string, and the second is the path given to that call. When the form is first shown, it hands
 * its bar and label to ExcelConverter's static properties before the call, then closes.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;

namespace App
{
    public class ProgressForm : Form
    {
        public string inputPath;
        public string outputPath;
        private IContainer components;
        private ProgressBar progressBar;
        private Label statusLabel;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources;
            resources = new ComponentResourceManager(typeof(ProgressForm));
            progressBar = new ProgressBar();
            statusLabel = new Label();
            SuspendLayout();
            progressBar.ForeColor = Color.LimeGreen;
            progressBar.Location = new Point(12, 26);
            progressBar.Name = StringDecoder.DecodeText2722Len24();
            progressBar.Size = new Size(290, 13);
            progressBar.Style = ProgressBarStyle.Continuous;
            progressBar.TabIndex = 0;
            progressBar.Click += new EventHandler(this.progressBar_Click);
            statusLabel.AutoSize = true;
            statusLabel.Location = new Point(12, 9);
            statusLabel.Name = StringDecoder.DecodeText710Len12();
            statusLabel.Size = new Size(35, 12);
            statusLabel.TabIndex = 1;
            statusLabel.Text = StringDecoder.DecodeText710Len12();
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 12f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(312, 44);
            Controls.Add(statusLabel);
            Controls.Add(progressBar);
            Icon = (Icon)resources.GetObject(StringDecoder.DecodeText2558Len20());
            MaximizeBox = false;
            MinimizeBox = false;
            Name = StringDecoder.DecodeText2410Len24();
            SizeGripStyle = SizeGripStyle.Hide;
            StartPosition = FormStartPosition.CenterScreen;
            Text = StringDecoder.DecodeText2232Len12();
            Load += new EventHandler(this.ProgressForm_Load);
            Shown += new EventHandler(this.ProgressForm_Shown);
            ResumeLayout(false);
            PerformLayout();
        }

        public ProgressForm(string inputPath, string outputPath)
        {
            this.inputPath = inputPath;
            InitializeComponent();
            this.outputPath = outputPath;
        }

        private void ProgressForm_Load(object sender, EventArgs e)
        {
            // Hiding the control box removes the title-bar close button while the operation runs.
            ControlBox = false;
            TopMost = true;
        }

        /// <summary>
        /// Setting value+1 and then value makes the final step a decrease. When value equals
        /// Maximum, Maximum is raised by one for that step and then restored; for example, Maximum
        /// 100 and value 100 give Maximum 101, Value 101, Value 100, Maximum 100. Values not above
        /// the current one are set directly.
        /// </summary>
        public static void StepProgress(ref ProgressBar bar, int value)
        {
            if (bar.Value < value)
            {
                if (value < bar.Maximum)
                {
                    bar.Value = value + 1;
                    bar.Value = value;
                }
                else
                {
                    ProgressBar grown = bar;
                    grown.Maximum++;
                    bar.Value = value + 1;
                    bar.Value = value;
                    ProgressBar shrunk = bar;
                    shrunk.Maximum--;
                }
            }
            else
            {
                bar.Value = value;
            }
            bar.Refresh();
        }

        private void progressBar_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// This runs on the UI thread, so Close happens only after Export or Import returns. A
        /// first argument that matches neither string leaves the form open.
        /// </summary>
        private void ProgressForm_Shown(object sender, EventArgs e)
        {
            ExcelConverter.ProgressBar = progressBar;
            ExcelConverter.StatusLabel = statusLabel;
            if (inputPath == StringDecoder.DecodeText282Len2())
            {
                Text = StringDecoder.DecodeText2232Len12();
                statusLabel.Text = "";
                ExcelConverter.Export(outputPath);
                Close();
                return;
            }
            if (inputPath == StringDecoder.DecodeText314Len2())
            {
                Text = StringDecoder.DecodeText2146Len12();
                statusLabel.Text = "";
                ExcelConverter.Import(outputPath);
                Close();
            }
        }
    }

    internal static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            // With fewer than two arguments, only a message box appears and the form is never
            // created.
            if (args.Length > 1)
            {
                Application.Run(new ProgressForm(args[0], args[1]));
                return;
            }
            MessageBox.Show(StringDecoder.DecodeText2060Len4());
        }
    }
}

/*
 * A fixed-size two-tab dialog that keeps the input and output paths given to its constructor.
 * Browse lets the user pick a folder, checks that a fixed set of files exists in it, and then
 * either shows the folder in pathBox or warns about a missing file. The reset buttons on both tabs
 * overwrite OutputPath with one constant, and both close buttons share one handler.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace App
{
	public class ImportForm : Form
	{
		private System.ComponentModel.IContainer components;
		private C1.C1Excel.C1XLBook xlBook;
		private TabControl mainTabs;
		private TabPage pathTab;
		private TextBox pathBox;
		private TabPage sheetTab;
		private TextBox pathHintBox;
		private Label pathHintLabel;
		private Label pathCaptionLabel;
		private Button clearButton;
		private Button browseButton;
		private Button closeButton;
		private Button resetButton;
		private Button sheetCloseButton;
		private Button sheetResetButton;
		private Button sheetClearButton;
		private Button sheetBrowseButton;
		private Label sheetHintLabel;
		private Label sheetCaptionLabel;
		private TextBox sheetHintBox;
		private TextBox sheetBox;

		public string InputPath;

		public string OutputPath;

		/// <summary>
		/// components is never assigned in InitializeComponent, so the null check leaves disposal
		/// to the base class.
		/// </summary>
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
			xlBook = new C1.C1Excel.C1XLBook();
			mainTabs = new TabControl();
			pathTab = new TabPage();
			closeButton = new Button();
			resetButton = new Button();
			clearButton = new Button();
			browseButton = new Button();
			pathHintLabel = new Label();
			pathCaptionLabel = new Label();
			pathHintBox = new TextBox();
			pathBox = new TextBox();
			sheetTab = new TabPage();
			sheetCloseButton = new Button();
			sheetResetButton = new Button();
			sheetClearButton = new Button();
			sheetBrowseButton = new Button();
			sheetHintLabel = new Label();
			sheetCaptionLabel = new Label();
			sheetHintBox = new TextBox();
			sheetBox = new TextBox();
			mainTabs.SuspendLayout();
			pathTab.SuspendLayout();
			sheetTab.SuspendLayout();
			SuspendLayout();
			mainTabs.Controls.Add(pathTab);
			mainTabs.Controls.Add(sheetTab);
			mainTabs.Location = new System.Drawing.Point(0, 1);
			mainTabs.Name = StringDecoder.DecodeText1842Len22();
			mainTabs.SelectedIndex = 0;
			mainTabs.Size = new System.Drawing.Size(594, 178);
			mainTabs.TabIndex = 0;
			pathTab.Controls.Add(closeButton);
			pathTab.Controls.Add(resetButton);
			pathTab.Controls.Add(clearButton);
			pathTab.Controls.Add(browseButton);
			pathTab.Controls.Add(pathHintLabel);
			pathTab.Controls.Add(pathCaptionLabel);
			pathTab.Controls.Add(pathHintBox);
			pathTab.Controls.Add(pathBox);
			pathTab.Location = new System.Drawing.Point(4, 22);
			pathTab.Name = StringDecoder.DecodeText1742Len16();
			pathTab.Padding = new System.Windows.Forms.Padding(3);
			pathTab.Size = new System.Drawing.Size(586, 152);
			pathTab.TabIndex = 0;
			pathTab.Text = StringDecoder.DecodeText1680Len18();
			pathTab.UseVisualStyleBackColor = true;
			closeButton.Location = new System.Drawing.Point(505, 122);
			closeButton.Name = StringDecoder.DecodeText1566Len14();
			closeButton.Size = new System.Drawing.Size(75, 23);
			closeButton.TabIndex = 7;
			closeButton.Text = StringDecoder.DecodeText1476Len6();
			closeButton.UseVisualStyleBackColor = true;
			closeButton.Click += CloseButton_Click;
			resetButton.Location = new System.Drawing.Point(420, 122);
			resetButton.Name = StringDecoder.DecodeText1412Len14();
			resetButton.Size = new System.Drawing.Size(75, 23);
			resetButton.TabIndex = 6;
			resetButton.Text = StringDecoder.DecodeText402Len4();
			resetButton.UseVisualStyleBackColor = true;
			resetButton.Click += ResetButton_Click;
			clearButton.Location = new System.Drawing.Point(505, 88);
			clearButton.Name = StringDecoder.DecodeText2256Len14();
			clearButton.Size = new System.Drawing.Size(75, 23);
			clearButton.TabIndex = 5;
			clearButton.Text = StringDecoder.DecodeText1126Len4();
			clearButton.UseVisualStyleBackColor = true;
			clearButton.Click += ClearButton_Click;
			browseButton.Location = new System.Drawing.Point(505, 32);
			browseButton.Name = StringDecoder.DecodeText1078Len14();
			browseButton.Size = new System.Drawing.Size(75, 23);
			browseButton.TabIndex = 4;
			browseButton.Text = StringDecoder.DecodeText1126Len4();
			browseButton.UseVisualStyleBackColor = true;
			browseButton.Click += BrowseButton_Click;
			pathHintLabel.AutoSize = true;
			pathHintLabel.Location = new System.Drawing.Point(11, 70);
			pathHintLabel.Name = StringDecoder.DecodeText916Len12();
			pathHintLabel.Size = new System.Drawing.Size(103, 12);
			pathHintLabel.TabIndex = 3;
			pathHintLabel.Text = StringDecoder.DecodeText872Len22();
			pathCaptionLabel.AutoSize = true;
			pathCaptionLabel.Location = new System.Drawing.Point(11, 14);
			pathCaptionLabel.Name = StringDecoder.DecodeText710Len12();
			pathCaptionLabel.Size = new System.Drawing.Size(108, 12);
			pathCaptionLabel.TabIndex = 2;
			pathCaptionLabel.Text = StringDecoder.DecodeText634Len26();
			pathHintBox.Location = new System.Drawing.Point(8, 85);
			pathHintBox.Multiline = true;
			pathHintBox.Name = StringDecoder.DecodeText1396Len16();
			pathHintBox.ReadOnly = true;
			pathHintBox.Size = new System.Drawing.Size(487, 29);
			pathHintBox.TabIndex = 1;
			pathBox.Location = new System.Drawing.Point(8, 29);
			pathBox.Multiline = true;
			pathBox.Name = StringDecoder.DecodeText300Len16();
			pathBox.ReadOnly = true;
			pathBox.Size = new System.Drawing.Size(487, 29);
			pathBox.TabIndex = 0;
			sheetTab.Controls.Add(sheetCloseButton);
			sheetTab.Controls.Add(sheetResetButton);
			sheetTab.Controls.Add(sheetClearButton);
			sheetTab.Controls.Add(sheetBrowseButton);
			sheetTab.Controls.Add(sheetHintLabel);
			sheetTab.Controls.Add(sheetCaptionLabel);
			sheetTab.Controls.Add(sheetHintBox);
			sheetTab.Controls.Add(sheetBox);
			sheetTab.Location = new System.Drawing.Point(4, 22);
			sheetTab.Name = StringDecoder.DecodeText192Len16();
			sheetTab.Padding = new System.Windows.Forms.Padding(3);
			sheetTab.Size = new System.Drawing.Size(586, 152);
			sheetTab.TabIndex = 1;
			sheetTab.Text = StringDecoder.DecodeText24Len18();
			sheetTab.UseVisualStyleBackColor = true;
			sheetCloseButton.Location = new System.Drawing.Point(505, 122);
			sheetCloseButton.Name = StringDecoder.DecodeText2750Len14();
			sheetCloseButton.Size = new System.Drawing.Size(75, 23);
			sheetCloseButton.TabIndex = 15;
			sheetCloseButton.Text = StringDecoder.DecodeText1476Len6();
			sheetCloseButton.UseVisualStyleBackColor = true;
			sheetCloseButton.Click += CloseButton_Click;
			sheetResetButton.Location = new System.Drawing.Point(420, 122);
			sheetResetButton.Name = StringDecoder.DecodeText1360Len14();
			sheetResetButton.Size = new System.Drawing.Size(75, 23);
			sheetResetButton.TabIndex = 14;
			sheetResetButton.Text = StringDecoder.DecodeText402Len4();
			sheetResetButton.UseVisualStyleBackColor = true;
			sheetResetButton.Click += SheetResetButton_Click;
			sheetClearButton.Location = new System.Drawing.Point(505, 88);
			sheetClearButton.Name = StringDecoder.DecodeText1828Len14();
			sheetClearButton.Size = new System.Drawing.Size(75, 23);
			sheetClearButton.TabIndex = 13;
			sheetClearButton.Text = StringDecoder.DecodeText1126Len4();
			sheetClearButton.UseVisualStyleBackColor = true;
			sheetBrowseButton.Location = new System.Drawing.Point(505, 32);
			sheetBrowseButton.Name = StringDecoder.DecodeText2472Len14();
			sheetBrowseButton.Size = new System.Drawing.Size(75, 23);
			sheetBrowseButton.TabIndex = 12;
			sheetBrowseButton.Text = StringDecoder.DecodeText1126Len4();
			sheetBrowseButton.UseVisualStyleBackColor = true;
			sheetHintLabel.AutoSize = true;
			sheetHintLabel.Location = new System.Drawing.Point(6, 70);
			sheetHintLabel.Name = StringDecoder.DecodeText2362Len12();
			sheetHintLabel.Size = new System.Drawing.Size(108, 12);
			sheetHintLabel.TabIndex = 11;
			sheetHintLabel.Text = StringDecoder.DecodeText634Len26();
			sheetCaptionLabel.AutoSize = true;
			sheetCaptionLabel.Location = new System.Drawing.Point(11, 14);
			sheetCaptionLabel.Name = StringDecoder.DecodeText2244Len12();
			sheetCaptionLabel.Size = new System.Drawing.Size(103, 12);
			sheetCaptionLabel.TabIndex = 10;
			sheetCaptionLabel.Text = StringDecoder.DecodeText872Len22();
			sheetHintBox.Location = new System.Drawing.Point(8, 85);
			sheetHintBox.Multiline = true;
			sheetHintBox.Name = StringDecoder.DecodeText1292Len16();
			sheetHintBox.ReadOnly = true;
			sheetHintBox.Size = new System.Drawing.Size(487, 29);
			sheetHintBox.TabIndex = 9;
			sheetBox.Location = new System.Drawing.Point(8, 29);
			sheetBox.Multiline = true;
			sheetBox.Name = StringDecoder.DecodeText2044Len16();
			sheetBox.ReadOnly = true;
			sheetBox.Size = new System.Drawing.Size(487, 29);
			sheetBox.TabIndex = 8;
			AutoScaleDimensions = new System.Drawing.SizeF(6f, 12f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			ClientSize = new System.Drawing.Size(593, 172);
			Controls.Add(mainTabs);
			FormBorderStyle = FormBorderStyle.FixedSingle;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = StringDecoder.DecodeText1886Len10();
			Text = StringDecoder.DecodeText130Len44();
			Load += ImportForm_Load;
			mainTabs.ResumeLayout(false);
			pathTab.ResumeLayout(false);
			pathTab.PerformLayout();
			sheetTab.ResumeLayout(false);
			sheetTab.PerformLayout();
			ResumeLayout(false);
		}

		public ImportForm(string inputPath, string outputPath)
		{
			// Controls are built before the paths are stored; neither path is copied into a text
			// box here.
			InitializeComponent();
			InputPath = inputPath;
			OutputPath = outputPath;
		}

		private void ImportForm_Load(object sender, EventArgs e)
		{
		}

		private void CloseButton_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void BrowseButton_Click(object sender, EventArgs e)
		{
			FolderBrowserDialog dialog = new FolderBrowserDialog();
			dialog.Description = StringDecoder.DecodeText1618Len28();
			dialog.RootFolder = Environment.SpecialFolder.Desktop;
			dialog.SelectedPath = StringDecoder.DecodeText1426Len20();
			dialog.ShowNewFolderButton = true;
			// Only OK continues; passing this makes the form the dialog's owner.
			if (dialog.ShowDialog(this) == DialogResult.OK)
			{
				string filePath = "";
				string message = "";
				// Each missing file overwrites message, so the warning names the last missing one.
				// For example, if the first and third files are missing, the third file's message
				// is shown.
				filePath = dialog.SelectedPath + StringDecoder.DecodeText688Len22();
				if (!File.Exists(filePath))
				{
					message = StringDecoder.DecodeText1234Len32();
				}
				filePath = dialog.SelectedPath + StringDecoder.DecodeText576Len18();
				if (!File.Exists(filePath))
				{
					message = StringDecoder.DecodeText946Len28();
				}
				filePath = dialog.SelectedPath + StringDecoder.DecodeText1548Len18();
				if (!File.Exists(filePath))
				{
					message = StringDecoder.DecodeText810Len28();
				}
				filePath = dialog.SelectedPath + StringDecoder.DecodeText458Len18();
				if (!File.Exists(filePath))
				{
					message = StringDecoder.DecodeText606Len28();
				}
				filePath = dialog.SelectedPath + StringDecoder.DecodeText2790Len28();
				if (!File.Exists(filePath))
				{
					message = StringDecoder.DecodeText420Len38();
				}
				// An empty message means all five files were found.
				if (string.IsNullOrEmpty(message))
				{
					pathBox.Text = dialog.SelectedPath;
				}
				else
				{
					MessageBox.Show(message, StringDecoder.DecodeText102Len6(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		private void ClearButton_Click(object sender, EventArgs e)
		{
		}

		private void ResetButton_Click(object sender, EventArgs e)
		{
			// Only the field changes; no text box is updated.
			OutputPath = StringDecoder.DecodeText42Len26();
		}

		private void SheetResetButton_Click(object sender, EventArgs e)
		{
			OutputPath = StringDecoder.DecodeText42Len26();
		}
	}
}

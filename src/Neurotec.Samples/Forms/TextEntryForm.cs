/*
 * A one-line text prompt: the constructor sets the caption and the label, Value reads or writes
 * the box, and OK or Cancel sets DialogResult before closing, so ShowDialog returns that result.
 */
using System;
using System.Windows.Forms;

namespace Neurotec.Samples.Forms
{
	public partial class TextEntryForm : Form
	{
		public TextEntryForm(string message, string title)
		{
			// Must run first, because it creates the label and the text box used below.
			InitializeComponent();
			Text = title;
			label.Text = message;
		}

		/// <summary>
		/// Same as the two-argument constructor, but pre-fills the text box.
		/// </summary>
		public TextEntryForm(string message, string title, string value)
			: this(message, title)
		{
			textBox.Text = value;
		}

		public string Value
		{
			get { return textBox.Text; }
			set { textBox.Text = value; }
		}

		private void BtnCancelClick(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		private void BtnOKClick(object sender, EventArgs e)
		{
			DialogResult = DialogResult.OK;
			Close();
		}
	}
}

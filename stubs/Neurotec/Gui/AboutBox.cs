// Stand-in: the about dialog, showing the title, version and copyright of the calling program.
using System.Drawing;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace Neurotec.Gui
{
	public static class AboutBox
	{
		/// <summary>
		/// Shows the dialog until it is closed. The program is the assembly whose code calls this
		/// (the running sample, also when a test runner hosts it); its title falls back to its name.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static void Show()
		{
			Assembly assembly = Assembly.GetCallingAssembly();
			AssemblyTitleAttribute title = (AssemblyTitleAttribute)System.Attribute.GetCustomAttribute(assembly, typeof(AssemblyTitleAttribute));
			AssemblyCopyrightAttribute copyright = (AssemblyCopyrightAttribute)System.Attribute.GetCustomAttribute(assembly, typeof(AssemblyCopyrightAttribute));
			string name = title != null && title.Title.Length > 0 ? title.Title : assembly.GetName().Name;

			using (Form form = new Form())
			{
				Label label = new Label();
				label.AutoSize = true;
				label.Location = new Point(12, 12);
				label.Text = string.Format("{0}\nVersion {1}\n{2}", name, assembly.GetName().Version, copyright != null ? copyright.Copyright : string.Empty);
				Button ok = new Button();
				ok.Text = "OK";
				ok.DialogResult = DialogResult.OK;
				form.Text = "About " + name;
				form.FormBorderStyle = FormBorderStyle.FixedDialog;
				form.MaximizeBox = false;
				form.MinimizeBox = false;
				form.ShowInTaskbar = false;
				form.StartPosition = FormStartPosition.CenterParent;
				form.Controls.Add(label);
				form.Controls.Add(ok);
				form.AcceptButton = ok;
				form.CancelButton = ok;
				form.ClientSize = new Size(System.Math.Max(label.PreferredWidth + 24, 240), label.PreferredHeight + ok.Height + 36);
				ok.Location = new Point(form.ClientSize.Width - ok.Width - 12, form.ClientSize.Height - ok.Height - 12);
				form.ShowDialog();
			}
		}
	}
}

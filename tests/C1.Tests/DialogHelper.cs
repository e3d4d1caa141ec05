using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace C1.Tests
{
	/// <summary>
	/// Dismisses message boxes the way a user would: a timer on the test's thread finds the open
	/// message box and clicks its OK button. Use around any code that can show one (the grid's
	/// licence message comes on the first paint or SupportInfo assignment of the process):
	/// <c>using (DialogHelper.AutoDismiss()) { ... }</c>.
	/// </summary>
	public static class DialogHelper
	{
		/// <summary>Captions of all message boxes dismissed in this process, in order.</summary>
		public static readonly List<string> Dismissed = new List<string>();

		public static IDisposable AutoDismiss()
		{
			Timer timer = new Timer();
			timer.Interval = 100;
			timer.Tick += delegate { DismissOpen(); };
			timer.Start();
			return timer;
		}

		static void DismissOpen()
		{
			List<Form> forms = new List<Form>();
			foreach (Form f in Application.OpenForms)
				forms.Add(f);
			foreach (Form f in forms)
			{
				if (!f.Modal || !f.GetType().FullName.Contains("MessageBox"))
					continue;
				foreach (Control c in f.Controls)
				{
					Button b = c as Button;
					if (b != null && (b.DialogResult == DialogResult.OK || b.Text == "OK"))
					{
						Dismissed.Add(f.Text);
						b.PerformClick();
						break;
					}
				}
			}
		}
	}
}

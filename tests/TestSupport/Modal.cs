using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;

namespace Seldatix.TestSupport
{
	/// <summary>
	/// Runs code that may open modal windows (message boxes, dialogs) and answers each one, so that
	/// a test of a job that asks the user something does not wait for a person.
	/// </summary>
	public static class Modal
	{
		/// <summary>
		/// Runs the action on the calling thread. Each modal window that opens meanwhile is passed to
		/// <paramref name="answer"/> (which may fill it in and must close it); when no answer is given
		/// it is closed with DialogResult.OK. Returns the text of every modal window seen, in order:
		/// for a message box its caption and message, for another window its title.
		/// </summary>
		public static List<string> Run(Action action, Action<Form> answer = null)
		{
			List<string> seen = new List<string>();
			Timer timer = new Timer();
			timer.Interval = 50;
			timer.Tick += delegate
			{
				foreach (Form form in new List<Form>(OpenForms()))
				{
					if (!form.Modal || !form.Visible || form.Tag as string == "answered")
						continue;
					form.Tag = "answered";
					seen.Add(Describe(form));
					if (answer != null && !IsMessageBox(form))
						answer(form);
					else
					{
						form.DialogResult = DefaultAnswer(form);
						form.Close();
					}
				}
			};
			timer.Start();
			try
			{
				action();
			}
			finally
			{
				timer.Stop();
				timer.Dispose();
			}
			return seen;
		}

		/// <summary>Message boxes are answered Yes where they ask, else OK.</summary>
		public static DialogResult YesNoAnswer = DialogResult.Yes;

		private static DialogResult DefaultAnswer(Form form)
		{
			if (!IsMessageBox(form))
				return DialogResult.OK;
			// a box that asks OK or Cancel (no Yes) gets OK, or Cancel where the answer is No
			FieldInfo field = form.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic | BindingFlags.Instance);
			if (field != null && (MessageBoxButtons)field.GetValue(form) == MessageBoxButtons.OKCancel)
				return YesNoAnswer == DialogResult.Yes ? DialogResult.OK : DialogResult.Cancel;
			return YesNoAnswer;
		}

		private static IEnumerable<Form> OpenForms()
		{
			foreach (Form form in Application.OpenForms)
				yield return form;
		}

		private static bool IsMessageBox(Form form)
		{
			return form.GetType().Name == "MessageBoxForm";
		}

		private static string Describe(Form form)
		{
			if (!IsMessageBox(form))
				return form.Text;
			FieldInfo field = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
			return form.Text + ": " + (field == null ? "" : field.GetValue(form));
		}
	}
}

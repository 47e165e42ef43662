/*
 * Runs a call while a timer closes, every 100 ms, each visible form that opened during it. It
 * returns their texts in the order closed: the form type's private msgbox_text field when it has
 * one, otherwise the form's title.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace VelleDex.Tests
{
	/// <summary>Closes the message boxes a call shows, which would otherwise wait for a click.</summary>
	static class Boxes
	{
		public static List<string> Close(Action action)
		{
			List<string> shown = new List<string>();
			List<Form> before = Application.OpenForms.Cast<Form>().ToList();
			using (Timer timer = new Timer { Interval = 100 })
			{
				// The tick fires only while a message loop runs, as a modal box's loop does; a
				// call that shows no form returns an empty list.
				timer.Tick += (s, e) =>
				{
					foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible && !before.Contains(f)).ToList())
					{
						var text = f.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
						shown.Add(text == null ? f.Text : (string)text.GetValue(f));
						f.Close();
					}
				};
				timer.Start();
				action();
			}
			return shown;
		}
	}
}

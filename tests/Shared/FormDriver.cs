using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;

/// <summary>
/// Drives the programs' own forms in tests: reaches their private controls and handlers, pumps
/// messages, and answers the message boxes a click opens, recording their texts.
/// </summary>
static class FormDriver
{
	const BindingFlags ANY = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;

	public static T Get<T>(object owner, string name)
	{
		Type t = owner as Type ?? owner.GetType();
		for (; t != null; t = t.BaseType)
		{
			FieldInfo f = t.GetField(name, ANY);
			if (f != null)
			{
				return (T)f.GetValue(owner is Type ? null : owner);
			}
		}
		throw new MissingFieldException(name);
	}

	public static void Set(object owner, string name, object value)
	{
		Type t = owner as Type ?? owner.GetType();
		t.GetField(name, ANY).SetValue(owner is Type ? null : owner, value);
	}

	public static object Call(object owner, string name, params object[] args)
	{
		return owner.GetType().GetMethod(name, ANY).Invoke(owner, args);
	}

	public static void Click(Form f, string button)
	{
		Get<Button>(f, button).PerformClick();
	}

	/// <summary>Pumps messages until done() holds or the time runs out; returns done().</summary>
	public static bool PumpUntil(Func<bool> done, int ms)
	{
		DateTime end = DateTime.Now.AddMilliseconds(ms);
		while (!done() && DateTime.Now < end)
		{
			Application.DoEvents();
			System.Threading.Thread.Sleep(20);
		}
		return done();
	}

	/// <summary>
	/// Runs action; every message box opened meanwhile is closed (answered with its default
	/// button) and its text returned in order.
	/// </summary>
	public static List<string> AnswerBoxes(Action action)
	{
		List<string> texts = new List<string>();
		Timer t = new Timer();
		t.Interval = 100;
		t.Tick += delegate {
			foreach (Form f in new List<Form>(EnumForms()))
			{
				if (f.GetType().FullName.Contains("MessageBox"))
				{
					texts.Add(Get<string>(f, "msgbox_text"));
					f.Close();
				}
			}
		};
		t.Start();
		try
		{
			action();
		}
		finally
		{
			t.Stop();
			t.Dispose();
		}
		return texts;
	}

	static IEnumerable<Form> EnumForms()
	{
		foreach (Form f in Application.OpenForms)
		{
			yield return f;
		}
	}
}

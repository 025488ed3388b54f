/*
 * Test helpers that answer modal dialogs with a polling timer and read private fields by
 * reflection.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

namespace Tests
{
  /// <summary>
  /// Answers a form shown modally, and reaches a control's private parts.
  /// </summary>
  static class Ui
  {
    public static void Answer(Func<Form, bool> match, Action<Form> action)
    {
      // Every 50 ms the timer scans open forms, stopping before it acts so the action runs once,
      // on the UI thread while a modal loop runs.
      Timer tm = new Timer { Interval = 50 };
      tm.Tick += delegate
      {
        foreach (Form f in Application.OpenForms)
          if (f.Visible && match(f)) { tm.Stop(); action(f); return; }
      };
      tm.Start();
    }

    public static void AnswerFileDialog(FileDialog dialog, string filename)
    {
      Answer(f => f.GetType().Name == "DialogForm", f =>
      {
        ((ComboBox) Field(dialog, "fileNameComboBox")).Text = filename;
        ((Button) Field(dialog, "openSaveButton")).PerformClick();
      });
    }

    public static object Field(object obj, string name)
    {
      // Walks the base types because GetField doesn't return private fields declared in a base
      // class; null if none matches.
      for (Type t = obj.GetType(); t != null; t = t.BaseType)
      {
        FieldInfo fi = t.GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
        if (fi != null) return fi.GetValue(obj);
      }
      return null;
    }

    public static T Find<T>(Control parent, string name) where T : Control
    {
      // Throws if no control has the name, or it isn't a T.
      return (T) parent.Controls.Find(name, true)[0];
    }
  }
}

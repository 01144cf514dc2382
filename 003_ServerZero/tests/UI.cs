using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using ServerZeroCore.BusinessLayer;

namespace ServerZero.Tests
{
    /// <summary>
    /// Drives the forms as a user would: reads their controls, runs their own handlers and answers
    /// the dialogs they open.
    /// </summary>
    static class UI
    {
        const BindingFlags All = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly;

        public static T Get<T>(object o, string name)
        {
            for (var t = o.GetType(); t != null; t = t.BaseType)
            {
                var f = t.GetField(name, All);
                if (f != null) return (T)f.GetValue(o);
                var p = t.GetProperty(name, All);
                if (p != null) return (T)p.GetValue(o);
            }
            throw new MissingMemberException(o.GetType().Name, name);
        }

        public static void Text(object form, string control, string text) => Get<Control>(form, control).Text = text;

        /// <summary>Runs the form's own event handler (button click, ribbon item click...).</summary>
        public static void Click(object form, string handler)
        {
            for (var t = form.GetType(); t != null; t = t.BaseType)
            {
                var m = t.GetMethod(handler, All);
                if (m == null) continue;
                var type = m.GetParameters()[1].ParameterType;
                var ctor = type.GetConstructors()[0];
                var args = type == typeof(EventArgs) ? EventArgs.Empty : ctor.Invoke(new object[ctor.GetParameters().Length]);
                m.Invoke(form, new object[] { form, args });
                return;
            }
            throw new MissingMethodException(form.GetType().Name, handler);
        }

        public static void DoEvents(int ms)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            do { Application.DoEvents(); Thread.Sleep(10); } while (DateTime.Now < end);
        }

        /// <summary>
        /// When a dialog of type T is shown (modally, by the code under test), runs the answer on it.
        /// </summary>
        public static void WhenShown<T>(Action<T> answer, Func<T, bool> which = null) where T : Form
        {
            var timer = new System.Windows.Forms.Timer { Interval = 50 };
            T seen = null;
            timer.Tick += (s, e) =>
            {
                var form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible && (which == null || which(f)));
                // The dialog is answered on the tick after it is first seen, once its Load has ended.
                if (form == null || form != seen) { seen = form; return; }
                timer.Stop();
                timer.Dispose();
                answer(form);
            };
            timer.Start();
        }

        /// <summary>Answers the next message box with the given button ("Yes", "OK"...).</summary>
        public static void AnswerMessageBox(DialogResult result)
        {
            WhenShown<Form>(f => f.DialogResult = result, f => f.GetType().Name.Contains("MessageBox"));
        }

        public static string NewConfigPath() => Path.Combine(Path.GetTempPath(), "szcfg-" + Guid.NewGuid().ToString("N"));

        public static CLS_Configuration_BAL NewConfiguration(out string path)
        {
            path = NewConfigPath();
            return new CLS_Configuration_BAL(path);
        }
    }
}

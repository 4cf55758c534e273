using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

namespace GHost.Tests.RaldaDex
{
    // Drives RaldaDex's forms the way a user does: calls their own (private) handlers and reads their
    // controls by reflection, and pumps the UI thread while the device thread posts to it.
    static class Ui
    {
        const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic;

        public static T Get<T>(object form, string field)
        {
            return (T)form.GetType().GetField(field, Any).GetValue(form);
        }

        public static object Call(object target, string method, params object[] args)
        {
            Type type = target as Type ?? target.GetType();
            return type.GetMethod(method, Any).Invoke(target is Type ? null : target, args);
        }

        public static void Click(object form, string handler)
        {
            Call(form, handler, null, EventArgs.Empty);
        }

        // Program.SetLanguage, as Program.Main runs it before the first form.
        public static void SetLanguage()
        {
            Call(typeof(global::RaldaDex.Main).Assembly.GetType("RaldaDex.Program"), "SetLanguage");
        }

        public static bool WaitFor(Func<bool> done, int milliseconds)
        {
            Stopwatch sw = Stopwatch.StartNew();
            while (!done() && sw.ElapsedMilliseconds < milliseconds)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
            return done();
        }
    }

    // Answers the modal windows the forms open, on the UI thread's own loop: a file dialog is
    // accepted with the name it holds (cancelled when it keeps refusing), a message box is closed
    // and its text kept.
    sealed class Modals : IDisposable
    {
        public readonly List<string> Texts = new List<string>();
        readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
        int accepted;

        public Modals()
        {
            timer.Tick += Answer;
            timer.Start();
        }

        void Answer(object sender, EventArgs e)
        {
            try
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.Modal).ToList())
                {
                    if (f.GetType().Name == "MessageBoxForm")
                    {
                        Texts.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f));
                        f.Close();
                    }
                    else if (f.AcceptButton is Button && accepted++ < 10)
                        f.BeginInvoke(new MethodInvoker(((Button)f.AcceptButton).PerformClick)); // after this tick: a refusal opens a message box
                    else
                        f.Close();
                }
            }
            catch (Exception ex)
            {
                Texts.Add(ex.ToString());
            }
        }

        public void Dispose()
        {
            timer.Dispose();
        }
    }
}

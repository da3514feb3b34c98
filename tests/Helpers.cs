using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Act.UI;
using Act.UI.Core;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Tests
{
    /// <summary>A window that a job opened, as the helper saw it before closing it.</summary>
    public class Seen
    {
        public Type Type;
        public string Caption;
        public string Message;
    }

    public static class Host
    {
        /// <summary>The stand-in host with the given menu items on BarTop and the plugin loaded on it.</summary>
        public static ActApplication Load(IPlugin plugin, params string[] menuItems)
        {
            ActApplication app = new ActApplication();
            foreach (string item in menuItems)
                app.Explorer.CommandBarCollection["BarTop"].ControlCollection.Add(new CommandBarButton(item, item, null, item, null, null));
            plugin.OnLoad(app);
            return app;
        }

        /// <summary>Calls a private member of the plugin: the code that runs behind the licence check.</summary>
        public static object Call(object target, string method, params object[] args)
        {
            MethodInfo m = target.GetType().GetMethods(BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public)
                .First(x => x.Name == method && x.GetParameters().Length == args.Length);
            try
            {
                return m.Invoke(m.IsStatic ? null : target, args);
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
            }
        }

        public static T Handler<T>(object target, string method) where T : class
        {
            return Delegate.CreateDelegate(typeof(T), target, method) as T;
        }

        /// <summary>Writes the made-up texts for hidden string ids beside the assembly that reads them.</summary>
        public static void Strings(Assembly assembly, IDictionary<int, string> texts)
        {
            string path = Path.Combine(Path.GetDirectoryName(assembly.Location), assembly.GetName().Name + ".strings");
            File.WriteAllLines(path, texts.Select(t => t.Key + "=" + t.Value));
        }

        /// <summary>
        /// A made-up program at the path: a script that, when started, adds its own name to
        /// started.log in its folder.
        /// </summary>
        public static string Program(string path)
        {
            File.WriteAllText(path, "#!/bin/sh\nbasename \"$0\" >> \"$(dirname \"$0\")/started.log\"\n");
            Process.Start("chmod", "+x " + path).WaitForExit();
            return path;
        }

        /// <summary>The names of the folder's made-up programs started, once as many as expected have (or 10 s).</summary>
        public static string[] Started(string folder, int count)
        {
            string log = Path.Combine(folder, "started.log");
            for (int i = 0; i < 100 && (!File.Exists(log) || File.ReadAllLines(log).Length < count); i++)
                System.Threading.Thread.Sleep(100);
            return File.Exists(log) ? File.ReadAllLines(log).OrderBy(n => n).ToArray() : new string[0];
        }

        /// <summary>
        /// Runs the action; every modal window it opens (message boxes included) is recorded and
        /// answered with the given result.
        /// </summary>
        public static List<Seen> Dialogs(Action action, DialogResult answer = DialogResult.Cancel)
        {
            List<Seen> seen = new List<Seen>();
            HashSet<Form> closed = new HashSet<Form>();
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (!form.Modal || closed.Contains(form) || !form.Visible)
                        continue;
                    closed.Add(form);
                    FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
                    seen.Add(new Seen { Type = form.GetType(), Caption = form.Text, Message = text == null ? null : (string)text.GetValue(form) });
                    form.DialogResult = answer;
                    form.Close();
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
    }
}

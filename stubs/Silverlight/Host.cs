// Stand-in for the browser page that hosts a Silverlight app: it runs the app from a console, one action a line.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;

public static class Host
{
    static void Main(string[] args)
    {
        var type = Assembly.LoadFrom(args[0]).GetTypes().First(t => t.IsSubclassOf(typeof(Application)));
        Run((Application)Activator.CreateInstance(type), Console.In, Console.Out);
    }

    // Starts the app, runs each action read until the input ends, then exits the app.
    public static void Run(Application app, TextReader input, TextWriter output)
    {
        var listener = new TextWriterTraceListener(output);
        Trace.Listeners.Add(listener);
        app.Start();
        for (string line; (line = input.ReadLine()) != null;)
        {
            string[] words = (line + " ").Split(' ');
            var element = ((FrameworkElement)app.RootVisual).FindName(words[1]) as FrameworkElement;
            if (element == null)
            {
                output.WriteLine("No element named '" + words[1] + "'");
            }
            else if (words[0] == "click")
            {
                app.Run(element.PressLeftButton);
            }
            else if (words[0] == "select")
            {
                app.Run(() => ((ListBoxItem)((ItemsControl)element).Items[int.Parse(words[2])]).IsSelected = true);
            }
            else if (words[0] == "show")
            {
                Show(element, 0, output);
            }
        }
        app.Close();
        Trace.Listeners.Remove(listener);
    }

    static void Show(FrameworkElement element, int depth, TextWriter output)
    {
        object[] parts =
        {
            element.GetType().Name,
            element.Name,
            (element as ContentControl)?.Content is string text ? '"' + text + '"' : null,
            ((element as Panel)?.Background as SolidColorBrush)?.Color,
            element is ToggleButton toggle ? "IsChecked=" + toggle.IsChecked : null,
        };
        output.WriteLine(new string(' ', 2 * depth) + string.Join(" ", parts.Where(part => part != null)));
        foreach (var child in element.Held.OfType<FrameworkElement>())
        {
            Show(child, depth + 1, output);
        }
    }
}

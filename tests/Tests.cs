using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using MyControls;
using SilverlightRoutedEvents;
using Telerik.Windows;
using Xunit;

/// <summary>
/// Each test builds its own App or MyButton and its own output, so no element state passes from one
/// test to another.
/// </summary>
public class Tests
{
    /// <summary>
    /// Runs the app through Host.Run with the given lines as input and returns everything written
    /// to the writer: the trees printed by "show", any "No element named" lines, and any Trace
    /// output, because Host.Run adds a trace listener on the same writer for the length of the run.
    /// </summary>
    static string RunHost(Application app, string input)
    {
        var output = new StringWriter();
        Host.Run(app, new StringReader(input), output);
        return output.ToString();
    }

    [Fact]
    public void PreviewHandlerThatSetsHandledCancelsThePressOtherwiseClickThenPressedBubbles()
    {
        var button = new MyButton();
        var panel = new StackPanel { Children = { button } };
        // With cancel true, the first press is expected to give only "Tap ", because the preview
        // handler marks it handled. With cancel false, the second press gives "Tap Click Pressed".
        // So the whole string is "Tap Tap Click Pressed", and Tap is expected even when the
        // preview is cancelled.
        string seen = "";
        bool cancel = true;
        panel.AddHandler(MyButton.PreviewPressedEvent, new RoutedEventHandler((sender, e) => ((RadRoutedEventArgs)e).Handled = cancel));
        button.Tap += (sender, e) => seen += "Tap ";
        button.Click += (sender, e) => seen += "Click ";
        panel.AddHandler(MyButton.PressedEvent, new RoutedEventHandler((sender, e) => seen += "Pressed"));
        button.PressLeftButton();
        cancel = false;
        button.PressLeftButton();
        Assert.Equal("Tap Tap Click Pressed", seen);
    }

    [Fact]
    public void StartupShowsTheColourList()
    {
        // Host.Show prints the type, the name and quoted string content, indenting two spaces for
        // each level, so the three items appear as children of cbColors.
        Assert.Equal("RadComboBox cbColors\n  RadComboBoxItem \"Red\"\n  RadComboBoxItem \"Green\"\n  RadComboBoxItem \"Blue\"\n", RunHost(new App(), "show cbColors"));
    }

    [Fact]
    public void TapIsLoggedForEachPanelItBubblesThroughInnerFirst()
    {
        // The expected log has one entry for each panel the Tap passes through, inner first. The
        // Source stays btnTap in every entry even though the Sender changes.
        Assert.Equal("ListBox EventLog\n  ListBoxItem \"Sender: InnerPanel Event:Tap Source:btnTap\"\n  ListBoxItem \"Sender: MiddlePanel Event:Tap Source:btnTap\"\n  ListBoxItem \"Sender: OuterPanel Event:Tap Source:btnTap\"\n", RunHost(new App(), "click btnTap\nshow EventLog"));
    }

    [Fact]
    public void PressGoesOutFromTheInnerPanelUntilACheckedBoxStopsIt()
    {
        // The first press is expected to log Inner, Middle and Outer. Clicking cbMiddlePanel sets
        // its IsChecked to true, so the second press is expected to stop after Middle, which
        // leaves five entries in all.
        string output = RunHost(new App(), "click InnerPanel\nshow OuterPanel\nclick cbMiddlePanel\nclick InnerPanel\nshow EventLog");
        Assert.StartsWith("StackPanel OuterPanel #320000FF\n  StackPanel MiddlePanel #320000FF\n    StackPanel InnerPanel #320000FF\n", output);
        Assert.EndsWith("ListBox EventLog\n  ListBoxItem \"Inner\"\n  ListBoxItem \"Middle\"\n  ListBoxItem \"Outer\"\n  ListBoxItem \"Inner\"\n  ListBoxItem \"Middle\"\n", output);
    }

    [Fact]
    public void ChosenColourReachesEveryPanelAlthoughTheListHandledIt()
    {
        // Selecting item 1 is expected to set every panel's Background to the colour #32008000,
        // while LayoutRoot stays white. This holds even though RadComboBox marks the Selected
        // event handled.
        Assert.StartsWith("Grid LayoutRoot #FFFFFFFF\n  StackPanel OuterPanel #32008000\n    StackPanel MiddlePanel #32008000\n      StackPanel InnerPanel #32008000\n", RunHost(new App(), "select cbColors 1\nshow LayoutRoot"));
    }

    [Fact]
    public void UnhandledErrorIsReportedAfterTheFailingInput()
    {
        var app = new App();
        // The empty run starts and closes the app, so its Startup handlers have run before app.Run
        // is called here.
        RunHost(app, "");
        var errors = new StringWriter();
        Console.SetError(errors);
        app.Run(() =>
        {
            Deployment.Current.Dispatcher.BeginInvoke(() => Console.Error.Write("queued first; "));
            throw new InvalidOperationException("Bad \"value\"\r\nhere");
        });
        // Application.Run calls the UnhandledException handlers before it drains the dispatcher
        // queue. So the expected order, with the action queued by the input first, means the
        // report is expected to come out after it. The pattern expects double quotes to turn into
        // single quotes and the line break to turn into a backslash and n, followed by a stack
        // trace on the same line.
        Assert.Matches(@"^queued first; throw new Error\(""Unhandled Error in Silverlight 2 Application Bad 'value'\\nhere   at [^\n]*""\);\n$", errors.ToString());
    }
}

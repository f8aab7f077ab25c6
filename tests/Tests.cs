using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using MyControls;
using Telerik.Windows;
using Xunit;

public class Tests
{
    [Fact]
    public void PreviewHandlerThatSetsHandledCancelsThePressOtherwiseClickThenPressedBubbles()
    {
        var button = new MyButton();
        var panel = new StackPanel { Children = { button } };
        var seen = new List<string>();
        bool cancel = true;
        panel.AddHandler(MyButton.PreviewPressedEvent, new RoutedEventHandler((sender, e) => ((RadRoutedEventArgs)e).Handled = cancel));
        button.Click += (sender, e) => seen.Add("Click");
        panel.AddHandler(MyButton.PressedEvent, new RoutedEventHandler((sender, e) => seen.Add("Pressed")));
        button.PressLeftButton();
        cancel = false;
        button.PressLeftButton();
        Assert.Equal(new[] { "Click", "Pressed" }, seen);
    }
}

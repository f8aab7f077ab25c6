/*
 * Wires a page that demonstrates routed events by logging and tinting nested StackPanels. The
 * constructor registers class-level handlers, so every StackPanel on the route of a tap or a list
 * item selection runs them, and it fills the colour combo box. Tags on the combo items carry
 * translucent colours that the selection handler paints onto panels. The three mouse-down handlers
 * log their panel and can stop the bubbling depending on their check boxes.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Telerik.Windows.Controls;
using Telerik.Windows;
using ListBoxItem = System.Windows.Controls.ListBoxItem;

namespace SilverlightRoutedEvents
{
    public partial class Page : UserControl
    {

        public Page()
        {
            // Required to initialize variables
            InitializeComponent();

            // A class handler runs for each StackPanel the tap passes, so one tap logs one line
            // per panel on the route.
            EventManager.RegisterClassHandler(
                typeof(StackPanel),
                MyControls.MyButton.TapEvent,
                new RadRoutedEventHandler(HandleTapEvent));

            // The trailing true makes the handler run even after another handler has marked the
            // selection handled.
            EventManager.RegisterClassHandler(
                typeof(StackPanel),
                Telerik.Windows.Controls.ListBoxItem.SelectedEvent,
                new RoutedEventHandler(ItemSelected), true);

            cbColors.Items.Add(GetColorItem("Red", Colors.Red));
            cbColors.Items.Add(GetColorItem("Green", Colors.Green));
            cbColors.Items.Add(GetColorItem("Blue", Colors.Blue));
        }

        private RadComboBoxItem GetColorItem(string name, Color color)
        {
            RadComboBoxItem item = new RadComboBoxItem();
            // Color is a struct, so this alpha of 50 changes only the local copy and leaves
            // Colors.Red and the others untouched.
            color.A = 50;
            item.Content = name;
            item.Tag = color;
            return item;
        }


        void ItemSelected(object sender, RoutedEventArgs e)
        {
            RadRoutedEventArgs args = e as RadRoutedEventArgs;
            FrameworkElement source = args.Source as FrameworkElement;

            // The selection source is expected to be an item whose Tag holds a Color, such as
            // those GetColorItem builds.
            Color color = (Color)source.Tag;
            (sender as StackPanel).Background = new SolidColorBrush(color);
        }

        void HandleTapEvent(object sender, RadRoutedEventArgs e)
        {
            FrameworkElement s = sender as FrameworkElement;
            FrameworkElement source = e.Source as FrameworkElement;

            // With a tap from a button named b1 reaching panels named Inner and Outer, two lines
            // appear that differ only in Sender.
            string eventDescription = "Sender: " + s.Name + " Event:" + e.RoutedEvent.Name + " Source:" + source.Name;
            EventLog.Items.Add(new ListBoxItem() { Content = eventDescription });
        }

        private void InnerLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            EventLog.Items.Add(new ListBoxItem() { Content = "Inner" });
            (sender as StackPanel).Background = new SolidColorBrush(Color.FromArgb(50, 0, 0, 255));
            // When the box is checked, the event is marked handled, so later handlers on the route
            // registered without handledEventsToo are skipped.
            e.Handled = cbInnerPanel.IsChecked.Value;
        }

        private void MiddleLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            EventLog.Items.Add(new ListBoxItem() { Content = "Middle" });
            (sender as StackPanel).Background = new SolidColorBrush(Color.FromArgb(50, 0, 0, 255));
            e.Handled = cbMiddlePanel.IsChecked.Value;
        }

        private void OuterLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            EventLog.Items.Add(new ListBoxItem() { Content = "Outer" });
            (sender as StackPanel).Background = new SolidColorBrush(Color.FromArgb(50, 0, 0, 255));
            e.Handled = cbOuterPanel.IsChecked.Value;
        }
    }
}

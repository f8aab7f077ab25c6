/*
 * Turns each click on a WPF button into a chain of Telerik routed events. Tap is raised first,
 * then a tunneling PreviewPressed whose handlers can stop the rest of the chain. If nothing stops
 * it, the normal button click runs and a bubbling Pressed follows. The three CLR events only add
 * and remove handlers on the matching static routed event fields.
 */
using System.Windows;
using System.Windows.Controls;
using Telerik.Windows;

namespace MyControls
{
    public class MyButton : Button
    {
        /// <summary>
        /// Tunnel routing carries this event from the root down to the button, so ancestors get a
        /// chance to handle it before handlers on the button itself.
        /// </summary>
        public static readonly Telerik.Windows.RoutedEvent PreviewPressedEvent = Telerik.Windows.EventManager.RegisterRoutedEvent("PreviewPressed", Telerik.Windows.RoutingStrategy.Tunnel, typeof(System.Windows.RoutedEventHandler), typeof(MyButton));

        public static readonly Telerik.Windows.RoutedEvent PressedEvent = Telerik.Windows.EventManager.RegisterRoutedEvent("Pressed", Telerik.Windows.RoutingStrategy.Bubble, typeof(System.Windows.RoutedEventHandler), typeof(MyButton));

        /// <summary>
        /// Raised on every click, before PreviewPressed.
        /// </summary>
        public static readonly Telerik.Windows.RoutedEvent TapEvent = Telerik.Windows.EventManager.RegisterRoutedEvent("Tap", Telerik.Windows.RoutingStrategy.Bubble, typeof(RadRoutedEventHandler), typeof(MyButton));

        /// <summary>
        /// Tap handlers receive RadRoutedEventArgs, while Pressed and PreviewPressed use the
        /// standard WPF RoutedEventHandler signature.
        /// </summary>
        public event RadRoutedEventHandler Tap
        {
            add
            {
                DependencyObjectExtensions.AddHandler(this, TapEvent, value);
            }
            remove
            {
                DependencyObjectExtensions.RemoveHandler(this, TapEvent, value);
            }
        }

        public event System.Windows.RoutedEventHandler Pressed
        {
            add
            {
                DependencyObjectExtensions.AddHandler(this, PressedEvent, value);
            }
            remove
            {
                DependencyObjectExtensions.RemoveHandler(this, PressedEvent, value);
            }
        }

        public event System.Windows.RoutedEventHandler PreviewPressed
        {
            add
            {
                DependencyObjectExtensions.AddHandler(this, PreviewPressedEvent, value);
            }
            remove
            {
                DependencyObjectExtensions.RemoveHandler(this, PreviewPressedEvent, value);
            }
        }

        protected override void OnClick()
        {
            DependencyObjectExtensions.RaiseEvent(this, new RadRoutedEventArgs(TapEvent, this));
            // The args are kept in a variable so that Handled can be read after every
            // PreviewPressed handler has run.
            RadRoutedEventArgs args = new RadRoutedEventArgs(PreviewPressedEvent, this);
            DependencyObjectExtensions.RaiseEvent(this, args);
            // When a PreviewPressed handler sets Handled, base.OnClick is skipped, so the standard
            // Click event and Pressed are not raised.
            if (!args.Handled)
            {
                base.OnClick();
                // Pressed gets its own args object, which is not tied to the PreviewPressed event.
                args = new RadRoutedEventArgs(PressedEvent, this);
                DependencyObjectExtensions.RaiseEvent(this, args);
            }
        }
    }
}

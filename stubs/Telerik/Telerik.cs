// Stand-in for the control library's routed events and list controls: only what this project uses.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;

namespace Telerik.Windows
{
    public enum RoutingStrategy { Tunnel, Bubble, Direct }

    public class RoutedEvent
    {
        public string Name { get; init; }
        internal RoutingStrategy RoutingStrategy { get; init; }
    }

    public class RadRoutedEventArgs : RoutedEventArgs
    {
        public RadRoutedEventArgs(RoutedEvent routedEvent, object source)
        {
            RoutedEvent = routedEvent;
            Source = OriginalSource = source;
        }

        public RoutedEvent RoutedEvent { get; }
        public object Source { get; set; }
        public bool Handled { get; set; }
    }

    public delegate void RadRoutedEventHandler(object sender, RadRoutedEventArgs e);

    public static class EventManager
    {
        internal static readonly List<(Type Type, RoutedEvent Event, Delegate Handler, bool HandledEventsToo)> ClassHandlers = new();

        /// <summary>
        /// handlerType and ownerType are ignored in this stub, unlike the library, whose
        /// RoutedEvent keeps its handler type and owner type.
        /// </summary>
        public static RoutedEvent RegisterRoutedEvent(string name, RoutingStrategy routingStrategy, Type handlerType, Type ownerType) => new() { Name = name, RoutingStrategy = routingStrategy };

        public static void RegisterClassHandler(Type classType, RoutedEvent routedEvent, Delegate handler) => RegisterClassHandler(classType, routedEvent, handler, false);

        public static void RegisterClassHandler(Type classType, RoutedEvent routedEvent, Delegate handler, bool handledEventsToo) => ClassHandlers.Add((classType, routedEvent, handler, handledEventsToo));
    }

    public static class DependencyObjectExtensions
    {
        static readonly ConditionalWeakTable<DependencyObject, List<(RoutedEvent Event, Delegate Handler)>> Handlers = new();

        public static void AddHandler(this DependencyObject element, RoutedEvent routedEvent, Delegate handler) => Handlers.GetOrCreateValue(element).Add((routedEvent, handler));

        public static void RemoveHandler(this DependencyObject element, RoutedEvent routedEvent, Delegate handler) => Handlers.GetOrCreateValue(element).Remove((routedEvent, handler));

        // The route is the element and its Parent chain; at each element class handlers run before its own.
        public static void RaiseEvent(this DependencyObject element, RadRoutedEventArgs args)
        {
            var route = new List<DependencyObject>();
            for (var item = element; item != null; item = (item as FrameworkElement)?.Parent)
            {
                route.Add(item);
            }
            var strategy = args.RoutedEvent.RoutingStrategy;
            foreach (var item in strategy == RoutingStrategy.Tunnel ? Enumerable.Reverse(route) : route.Take(strategy == RoutingStrategy.Direct ? 1 : route.Count))
            {
                foreach (var entry in EventManager.ClassHandlers.ToArray())
                {
                    if (entry.Event == args.RoutedEvent && entry.Type.IsInstanceOfType(item) && (!args.Handled || entry.HandledEventsToo))
                    {
                        ((dynamic)entry.Handler)(item, args);
                    }
                }
                foreach (var entry in Handlers.GetOrCreateValue(item).ToArray())
                {
                    if (entry.Event == args.RoutedEvent && !args.Handled)
                    {
                        ((dynamic)entry.Handler)(item, args);
                    }
                }
            }
        }
    }
}

namespace Telerik.Windows.Controls
{
    public class ListBoxItem : System.Windows.Controls.ListBoxItem
    {
        public static readonly RoutedEvent SelectedEvent = EventManager.RegisterRoutedEvent("Selected", RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(ListBoxItem));

        public override bool IsSelected
        {
            get => base.IsSelected;
            set
            {
                if (value && !base.IsSelected)
                {
                    base.IsSelected = true;
                    this.RaiseEvent(new RadRoutedEventArgs(SelectedEvent, this));
                }
                base.IsSelected = value;
            }
        }
    }

    public class RadComboBoxItem : ListBoxItem { }

    // Takes its item's Selected event as its selection, so the event goes on up handled.
    public class RadComboBox : System.Windows.Controls.ItemsControl
    {
        public RadComboBox() => this.AddHandler(ListBoxItem.SelectedEvent, new RoutedEventHandler((sender, e) => ((RadRoutedEventArgs)e).Handled = true));
    }
}

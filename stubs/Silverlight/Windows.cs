// Stand-in for the Silverlight plug-in's runtime classes: only what this project uses. It draws nothing.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Input;
using System.Windows.Media;
using System.Xml.Linq;
using Portable.Xaml;
using Portable.Xaml.Markup;

[assembly: XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows")]
[assembly: XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows.Controls")]

namespace System.Windows
{
    public class DependencyObject { }

    public class UIElement : DependencyObject
    {
        public event MouseButtonEventHandler MouseLeftButtonDown;

        protected virtual void OnMouseLeftButtonDown(MouseButtonEventArgs e) => MouseLeftButtonDown?.Invoke(this, e);

        // The press goes up the Parent chain until a handler sets Handled.
        public void PressLeftButton()
        {
            var e = new MouseButtonEventArgs();
            for (var element = this; element != null && !e.Handled; element = (element as FrameworkElement)?.Parent as UIElement)
            {
                element.OnMouseLeftButtonDown(e);
            }
        }
    }

    [RuntimeNameProperty("Name")]
    public class FrameworkElement : UIElement
    {
        public string Name { get; set; }
        public object Tag { get; set; }
        public DependencyObject Parent { get; private set; }
        public object HorizontalAlignment { get; set; }
        public object VerticalAlignment { get; set; }

        internal virtual IEnumerable Held => Array.Empty<object>();

        public object FindName(string name) => Name == name ? this : Held.OfType<FrameworkElement>().Select(e => e.FindName(name)).FirstOrDefault(e => e != null);

        internal object Adopt(object item)
        {
            if (item is FrameworkElement element)
            {
                element.Parent = this;
            }
            return item;
        }
    }

    public class RoutedEventArgs : EventArgs
    {
        public object OriginalSource { get; protected set; }
    }

    public delegate void RoutedEventHandler(object sender, RoutedEventArgs e);

    public class StartupEventArgs : EventArgs { }

    public class ApplicationUnhandledExceptionEventArgs(Exception error) : EventArgs
    {
        public Exception ExceptionObject { get; } = error;
        public bool Handled { get; set; }
    }

    public class Application
    {
        public event EventHandler<StartupEventArgs> Startup;
        public event EventHandler Exit;
        public event EventHandler<ApplicationUnhandledExceptionEventArgs> UnhandledException;

        public UIElement RootVisual { get; set; }
        public object Resources { get; set; }

        protected void InitializeComponent() => Xaml.Load(this);

        public void Start() => Run(() => Startup?.Invoke(this, new StartupEventArgs()));

        // What the input throws goes to UnhandledException, and on if left unhandled.
        public void Run(Action input)
        {
            try
            {
                input();
            }
            catch (Exception error)
            {
                var e = new ApplicationUnhandledExceptionEventArgs(error);
                UnhandledException?.Invoke(this, e);
                if (!e.Handled)
                {
                    throw;
                }
            }
            Deployment.Current.Dispatcher.RunQueue();
        }

        public void Close() => Exit?.Invoke(this, EventArgs.Empty);
    }

    public class Deployment
    {
        public static Deployment Current { get; } = new();
        public Dispatcher Dispatcher { get; } = new();
    }

    public class Dispatcher
    {
        readonly Queue<Action> queue = new();

        /// <summary>
        /// The action only waits in a queue that Application.Run drains after each input, and
        /// nothing is returned. Silverlight's BeginInvoke instead runs it later on the UI thread
        /// and returns a DispatcherOperation.
        /// </summary>
        public void BeginInvoke(Action action) => queue.Enqueue(action);

        internal void RunQueue()
        {
            while (queue.TryDequeue(out var action))
            {
                action();
            }
        }
    }

    // Stands for the code that Silverlight's build makes from each XAML file.
    static class Xaml
    {
        internal static void Load(object target)
        {
            var type = target.GetType();
            foreach (string resource in type.Assembly.GetManifestResourceNames())
            {
                string text = new StreamReader(type.Assembly.GetManifestResourceStream(resource)).ReadToEnd();
                string name = (string)XElement.Parse(text).Attribute(XName.Get("Class", "http://schemas.microsoft.com/winfx/2006/xaml"));
                if (("." + type.FullName).EndsWith("." + name))
                {
                    var context = new XamlSchemaContext();
                    var writer = new XamlObjectWriter(context, new XamlObjectWriterSettings { RootObjectInstance = target });
                    XamlServices.Transform(new XamlXmlReader(new StringReader(text), context), writer);
                    foreach (var field in type.GetFields(BindingFlags.Instance | BindingFlags.NonPublic))
                    {
                        object element = (target as FrameworkElement)?.FindName(field.Name);
                        if (element != null)
                        {
                            field.SetValue(target, element);
                        }
                    }
                }
            }
        }
    }
}

namespace System.Windows.Controls
{
    public class Control : FrameworkElement { }

    [ContentProperty("Content")]
    public class ContentControl : Control
    {
        object content;

        public object Content
        {
            get => content;
            set => content = Adopt(value);
        }

        internal override IEnumerable Held => new[] { content };
    }

    public class UserControl : ContentControl
    {
        protected void InitializeComponent() => Xaml.Load(this);
    }

    public class ElementCollection<T>(FrameworkElement owner) : Collection<T>
    {
        protected override void InsertItem(int index, T item) => base.InsertItem(index, (T)owner.Adopt(item));
    }

    [ContentProperty("Children")]
    public class Panel : FrameworkElement
    {
        public Panel() => Children = new ElementCollection<UIElement>(this);

        public ElementCollection<UIElement> Children { get; }
        public Brush Background { get; set; }

        internal override IEnumerable Held => Children;
    }

    public class Grid : Panel { }

    public class StackPanel : Panel
    {
        public object Orientation { get; set; }
    }

    public class ItemsControl : Control
    {
        public ItemsControl() => Items = new ElementCollection<object>(this);

        public ElementCollection<object> Items { get; }

        internal override IEnumerable Held => Items;
    }

    public class ListBox : ItemsControl { }

    public class ListBoxItem : ContentControl
    {
        /// <summary>
        /// Setting this here only stores the flag. In Silverlight, setting IsSelected on a
        /// ListBoxItem also changes the owning ListBox's selection and raises its SelectionChanged
        /// event.
        /// </summary>
        public virtual bool IsSelected { get; set; }
    }

    public class Button : Primitives.ButtonBase { }

    public class CheckBox : Primitives.ToggleButton { }
}

namespace System.Windows.Controls.Primitives
{
    public class ButtonBase : ContentControl
    {
        public event RoutedEventHandler Click;

        protected virtual void OnClick() => Click?.Invoke(this, new RoutedEventArgs());

        /// <summary>
        /// Click is raised on the press itself here. Silverlight's ButtonBase, with its default
        /// ClickMode of Release, raises Click only when the button is released.
        /// </summary>
        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            e.Handled = true;
            OnClick();
        }
    }

    public class ToggleButton : ButtonBase
    {
        public bool? IsChecked { get; set; } = false;

        protected override void OnClick()
        {
            // Negating null leaves IsChecked null, so a null box never changes here. Silverlight's
            // ToggleButton turns null into false, and it also raises Checked and Unchecked, which
            // this stub does not have.
            IsChecked = !IsChecked;
            base.OnClick();
        }
    }
}

namespace System.Windows.Media
{
    public struct Color
    {
        public byte A, R, G, B;

        public static Color FromArgb(byte a, byte r, byte g, byte b) => new Color { A = a, R = r, G = g, B = b };

        public override string ToString() => $"#{A:X2}{R:X2}{G:X2}{B:X2}";
    }

    public static class Colors
    {
        public static Color White => Color.FromArgb(255, 255, 255, 255);
        public static Color Red => Color.FromArgb(255, 255, 0, 0);
        public static Color Green => Color.FromArgb(255, 0, 128, 0);
        public static Color Blue => Color.FromArgb(255, 0, 0, 255);
    }

    [TypeConverter(typeof(BrushConverter))]
    public class Brush { }

    public class SolidColorBrush(Color color) : Brush
    {
        public Color Color { get; set; } = color;
    }

    class BrushConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) => sourceType == typeof(string);

        /// <summary>
        /// Only the names of the four Colors properties shown here convert. Any other string,
        /// including a hex value such as #FF0000FF that Silverlight's XAML accepts, makes
        /// GetProperty return null and then throws.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) => new SolidColorBrush((Color)typeof(Colors).GetProperty((string)value).GetValue(null));
    }
}

namespace System.Windows.Input
{
    public class MouseButtonEventArgs : RoutedEventArgs
    {
        public bool Handled { get; set; }
    }

    public delegate void MouseButtonEventHandler(object sender, MouseButtonEventArgs e);
}

namespace System.Windows.Browser
{
    public static class HtmlPage
    {
        public static HtmlWindow Window { get; } = new();
    }

    // No script engine: Eval writes the script to standard error.
    public class HtmlWindow
    {
        public void Eval(string code) => Console.Error.WriteLine(code);
    }
}

namespace System.Windows.Ink
{
    public class Stroke { }
}

namespace System.Windows.Media.Animation
{
    public class Storyboard { }
}

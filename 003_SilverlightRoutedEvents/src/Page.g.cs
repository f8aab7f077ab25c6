using System.Windows.Controls;
using Telerik.Windows.Controls;

namespace SilverlightRoutedEvents
{
    // The fields that Silverlight's build makes from Page.xaml.
    public partial class Page
    {
        private RadComboBox cbColors;
        private ListBox EventLog;
        private CheckBox cbInnerPanel, cbMiddlePanel, cbOuterPanel;
    }
}

' Shows three ways of handling a button's press events, each writing the pressed button's content
' to debug output. One handler is added in code, one in XAML, and one is a class handler
' registered once for every StackPanel.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports Telerik.Windows
Imports Telerik.Windows.Controls

Partial Public Class Page
    Inherits UserControl
    Public Sub New()
        InitializeComponent()
        ' Registered on the page, so presses tunnelling down to any of the three buttons reach
        ' it first.
        Me.AddHandler(MyControls.MyButton.PreviewPressedEvent, New RoutedEventHandler(AddressOf OnButtonPreviewPressed))
    End Sub

    Private Sub OnButtonPreviewPressed(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Debug.WriteLine("Handler added on-the-fly: " & TryCast(e.OriginalSource, MyControls.MyButton).Content)
        ' The handler removes itself, so its message appears only for the first press that reaches
        ' the page.
        Me.RemoveHandler(MyControls.MyButton.PreviewPressedEvent, New RoutedEventHandler(AddressOf OnButtonPreviewPressed))
    End Sub

    Private Shared Sub OnButtonPressed(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Debug.WriteLine("Class Event Handler: " & TryCast(e.OriginalSource, MyControls.MyButton).Content)
    End Sub

    Private Sub MyButton_PreviewPressed(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Debug.WriteLine("Handler added in XAML: " & TryCast(e.OriginalSource, MyControls.MyButton).Content)
    End Sub

    ''' <summary>
    ''' The shared constructor runs once, before the first Page is created, so the class handler is
    ''' registered a single time.
    ''' </summary>
    Shared Sub New()
        ' The class handler covers every StackPanel instance that the Pressed event routes
        ' through, not only those on this page.
        Telerik.Windows.EventManager.RegisterClassHandler(GetType(StackPanel), MyControls.MyButton.PressedEvent, New RoutedEventHandler(AddressOf OnButtonPressed))
    End Sub
End Class

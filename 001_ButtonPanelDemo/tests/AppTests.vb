''' <summary>
''' Tests drive an App through Host.Run with scripted text commands and compare the captured output,
''' covering startup layout, handler order on clicks, and error reporting.
''' </summary>
Public Class AppTests
    ''' <summary>
    ''' Returns everything Host wrote, so each test asserts on one string.
    ''' </summary>
    Private Shared Function RunHost(ByVal app As Application, ByVal input As String) As String
        Dim output As New StringWriter()
        Host.Run(app, New StringReader(input), output)
        Return output.ToString()
    End Function

    <Fact>
    Public Sub StartupShowsPageWithTheThreeButtons()
        Assert.Equal("Grid LayoutRoot #FFFFFFFF
  StackPanel ButtonPanel
    MyButton btnYes ""Yes""
    MyButton btnNo ""No""
    MyButton btnCancel ""Cancel""
", RunHost(New App(), "show LayoutRoot"))
    End Sub

    <Fact>
    Public Sub PressesTraceTheOnTheFlyHandlerOnceThenTheXamlAndClassHandlers()
        ' Only the first btnYes press shows the on-the-fly line, while the XAML line and then the
        ' class line follow every press.
        Assert.Equal("Handler added on-the-fly: Yes
Handler added in XAML: Yes
Class Event Handler: Yes
Handler added in XAML: Yes
Class Event Handler: Yes
Handler added in XAML: No
Class Event Handler: No
", RunHost(New App(), "click btnYes
click btnYes
click btnNo"))
    End Sub

    <Fact>
    Public Sub UnhandledErrorIsHandledAndReportedToThePage()
        Dim app As New App()
        RunHost(app, "")
        Dim errors As New StringWriter()
        Console.SetError(errors)
        app.Run(Sub() Throw New InvalidOperationException("Bad ""value""" & vbCrLf & "here"))
        ' Double quotes become apostrophes and the line break an escaped \n before the stack text.
        Assert.Matches("^throw new Error\(""Unhandled Error in Silverlight 2 Application Bad 'value'\\nhere   at [^\n]*""\);\n$", errors.ToString())
    End Sub
End Class

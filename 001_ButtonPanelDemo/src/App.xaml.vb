' Runs the Silverlight application: startup makes a new Page the root visual. Unhandled exceptions
' are marked handled only when no debugger is attached. They are then passed to the hosting
' browser page as a JavaScript error.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class App
    Inherits Application
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub Application_Startup(ByVal sender As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        Me.RootVisual = New Page()
    End Sub
    Private Sub Application_Exit(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Exit
    End Sub
    Private Sub Application_UnhandledException(ByVal sender As Object, ByVal e As ApplicationUnhandledExceptionEventArgs) Handles Me.UnhandledException
        ' With a debugger attached, the exception is left unhandled so the debugger can break on
        ' it.
        If Not System.Diagnostics.Debugger.IsAttached Then
            ' This prompts the user when an error has occurred and 
            ' attempts to send info back to the website.
            e.Handled = True
            Me.ReportErrorToDOM(e)
        End If
    End Sub

    Private Sub ReportErrorToDOM(ByVal e As ApplicationUnhandledExceptionEventArgs)
        ' Any failure while reporting is swallowed, so the error handler itself never throws.
        Try
            Dim errorMsg As String = e.ExceptionObject.Message + e.ExceptionObject.StackTrace
            ' Double quotes become apostrophes and line breaks become a literal \n, so the text
            ' fits inside the double-quoted JavaScript string given to Eval.
            errorMsg = errorMsg.Replace(""""c, "'"c).Replace(vbCrLf, vbLf).Replace(vbLf, "\n")
            System.Windows.Browser.HtmlPage.Window.Eval("throw new Error(""Unhandled Error in Silverlight 2 Application " + errorMsg + """);")
        Catch ex As Exception
        End Try
    End Sub
End Class

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AppTests
    <Fact>
    Public Sub UnhandledErrorIsReportedToThePage()
        Host.Start(GetType(App).Assembly)
        Dim handled As Boolean
        ' The handler keeps the last Handled flag, and the test expects it to be True after the
        ' throw.
        AddHandler Application.Current.UnhandledException, Sub(sender, e) handled = e.Handled
        Dim script As New IO.StringWriter()
        Console.SetError(script)

        Dim thrown As New Exception("a ""b""" & vbCrLf & "c")
        Host.Run(Sub() Throw thrown)

        Assert.True(handled)
        ' The expected script puts the message inside throw new Error(...) with its double quotes
        ' turned into apostrophes and its CRLF written as a literal \n, then adds the stack trace
        ' and a newline.
        Assert.Equal("throw new Error(""Unhandled Error in Silverlight Application a 'b'\nc" & thrown.StackTrace & """);" & Environment.NewLine, script.ToString())
    End Sub
End Class

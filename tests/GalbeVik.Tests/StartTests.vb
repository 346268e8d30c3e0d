Public Class StartTests
    <Fact>
    Public Sub MainWindowShowsHomePage()
        OnUI(Sub()
                 StartApp()
                 Assert.Contains("ep://iphonesettings.html", CStr(Eval("$('#nav').html()")))
             End Sub)
    End Sub
End Class

<Assembly: TestCollectionOrderer("QUARARA.CFIFielder.Tests.ExitTestsLast", "QUARARACFIFielder.Tests")>

''' <summary>Exiting ends the program's forms, so its test runs after every other.</summary>
Public Class ExitTestsLast
    Implements ITestCollectionOrderer

    ''' <summary>
    ''' OrderBy on a Boolean puts False before True and keeps ties in their given order, so every
    ''' other collection runs as given and the one named after ExitTests runs last.
    ''' </summary>
    Public Function OrderTestCollections(ByVal testCollections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return testCollections.OrderBy(Function(c) c.DisplayName.Contains(NameOf(ExitTests)))
    End Function

End Class

Public Class ExitTests

    <Fact>
    Public Sub ExitApplicationFromThePlotListClosesTheShell()
        CloseAnyPlot()
        Click("Exit Application")
        Assert.False(Shell.Visible)
        Assert.Empty(Application.OpenForms)
    End Sub

End Class

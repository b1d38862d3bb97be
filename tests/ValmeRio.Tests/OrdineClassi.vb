Imports Xunit
Imports Xunit.Abstractions

<Assembly: TestCollectionOrderer("ValmeRio.Tests.OrdineClassi", "ValmeRio.Tests")>

''' <summary>The test classes share one program (its modules' variables live for the whole run), so
''' they run in one fixed order, by name, and a failure can be run again as it happened.</summary>
Public Class OrdineClassi
    Implements ITestCollectionOrderer

    Public Function OrderTestCollections(collezioni As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return collezioni.OrderBy(Function(c) c.DisplayName, StringComparer.Ordinal)
    End Function
End Class

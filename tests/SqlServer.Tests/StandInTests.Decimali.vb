Imports Xunit

Partial Public Class StandInTests
    ''' <summary>Decimal and money columns divide as decimals also when their values are whole, as 007's
    ''' split correction reads Round((EuroDepositi-EuroPrelievi)/EuroOrigine*100,10); int by int stays an
    ''' integer division.</summary>
    <Fact>
    Public Sub DecimalsDivideAsDecimalsAndIntegersAsIntegers()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE Q (Dep decimal(18,2), Orig decimal(18,2), Euro money, A int, B int) INSERT INTO Q VALUES (30, 100, 30, 30, 100)")
            Assert.Equal({New Object() {30.0, 0.3, 0, 0.305}}, Rows(c, "SELECT Round(Dep / Orig * 100, 10), Euro / B, A / B, 30.5 / B FROM Q").ToArray())
        End Using
    End Sub
End Class

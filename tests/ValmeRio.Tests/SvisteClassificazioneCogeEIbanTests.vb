Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the chart of accounts and the banks: the account that the update of the
''' classification (Classificazione_coge, Command13) makes for a group with none took its number
''' from the blank new row, and the account part of a Brazilian, Lithuanian or Mauritanian IBAN was
''' sliced at the wrong place.
''' </summary>
Public Class SvisteClassificazioneCogeEIbanTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Group B.76, sub-account 3, has no account in the plan: Command13 makes one whose
    ''' Number is the group's sub-account, 3 (it was read from the new row's own empty Number).</summary>
    <Fact>
    Public Sub IlNuovoContoDiUnGruppoPrendeIlSottoconto()
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, Sottogruppi, Dettagli, category, Number, Number1, IDMacro) values (7601, 'B.76', @p0, @p1, @p1, 'B', 2, 3, 4)", "Costi", "Affitti")
        Dim f = Apri("Classificazione_coge")
        Clic(f, "Command13")
        Assert.Equal({3}, Azienda.Sql(Ditta.Db, "select Number from conti where IdProgetto = 10000001 and IdGruppoCoge = 7601").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    ''' <summary>VerificaIban splits the account number out of valid IBANs of Brazil, Lithuania and
    ''' Mauritania (it began inside the branch code, inside the bank code, and at the national check
    ''' digits).</summary>
    <Fact>
    Public Sub IlContoDiUnIbanBrasilianoLituanoEMauritanoEGiusto()
        Dim conti = {"BR1800360305000010009795493C1", "LT121000011101001000", "MR1300020001010000123456753"}.Select(Function(iban)
                                                                                                                     Assert.True(CBool(Azienda.Chiama("FunzioniBanche", "VerificaIban", iban)))
                                                                                                                     Return CStr(Azienda.Campo("FunzioniBanche", "P_CCorr"))
                                                                                                                 End Function).ToArray()
        Assert.Equal({"0009795493", "11101001000", "00001234567"}, conti)
    End Sub
End Class

Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the head office's payslip entry (Gestionebustepagadipendentiinserimento_14,
''' opened by the journal's Command59): a share typed as text stopped the form with an error.
''' </summary>
Public Class SvisteBustePagaDipendentiInserimentoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A share of INAIL typed as text ("un terzo") and confirmed with Enter becomes the
    ''' default share 0,3333 and the focus moves on (its formatting raised an error).</summary>
    <Fact>
    Public Sub UnaQuotaInailNonNumericaPrendeLaQuotaPredefinita()
        Azienda.Campo("AbilitazioneUtente", "AB_Personale") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Progetta") = True
        Clic(Apri("I_partita_doppia_ConValuta"), "Command59")
        Dim f = Azienda.Maschera("Gestionebustepagadipendentiinserimento_14")
        Dim quota = Controllo(f, "QuotaInail")
        Azienda.Evento(quota, "OnEnter", EventArgs.Empty)
        quota.Text = "un terzo"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(quota, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.Equal("0,3333", quota.Text)
    End Sub
End Class

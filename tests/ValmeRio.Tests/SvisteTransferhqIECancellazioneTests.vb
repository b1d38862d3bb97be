' Checks that deleting a return made with Transferhq_IE is refused when its posting is ticked,
' keeping both the transfers row and the entry. The test saves a new return and ticks its journal
' rows. It then puts the entry number, the passage flag and the transfer id in VariabiliComuni, so
' the ledgers' correction call opens the form on that transfer. Command2 is pressed while Si
' answers Yes to each prompt.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in Transferhq_IE (funds back from the field).
''' </summary>
Public Class SvisteTransferhqIECancellazioneTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ' Clears the project id shared through VariabiliComuni, so a project chosen by an earlier
        ' test does not carry into the form.
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    ''' <summary>Runs a job answering Yes to each message box it shows.</summary>
    Private Shared Sub Si(lavoro As Action)
        ' A Windows Forms timer ticks on the UI thread, so it can close the message boxes the job
        ' shows modally, checking every 200 ms.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If m.GetType().Name = "MessageBoxForm" Then m.DialogResult = DialogResult.Yes : m.Close()
                               Next
                           End Sub
        t.Start()
        Try
            lavoro()
            ' Lets pending messages run before the timer is disposed.
            Application.DoEvents()
        Finally
            t.Dispose()
        End Try
    End Sub

    ''' <summary>Transferhq_IE: deleting a transfer whose posting is ticked keeps the transfer, as
    ''' CancellaPn keeps the posting (the transfer row was deleted all the same).</summary>
    <Fact>
    Public Sub CancellandoUnRientroSpuntatoIlTrasferimentoResta()
        Azienda.Campo("VariabiliComuni", "Id_sede") = 0
        Dim f = Apri("Transferhq_IE")
        Controllo(f, "Iddate").Text = "15/04/2024"
        Controllo(f, "IdDataBilancio").Text = "15/04/2024"
        Scegli(f, "DcProgetto", 10000002)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "ComboSede"), "OnEnter", EventArgs.Empty))
        Scegli(f, "DCBanca1", 110)
        Scegli(f, "DataCombo3", 1001)
        For Each campo In {"NetTransferred", "grossbirr", "received", "CambiatiInforEuro"}
            Controllo(f, campo).Text = "300"
        Next
        Controllo(f, "ExchangeRate").Text = "1"
        Clic(f, "Command1")
        Azienda.ChiudiForm()
        Dim numero = Ultima()
        Dim id = Azienda.Sql(Ditta.Db, "select max(id) from transfershq").Rows(0)(0)
        ' Ticks every journal row of the entry, the case in which deletion must keep it.
        Azienda.Sql(Ditta.Db, "update partitadoppia set spunta = 1 where numerotransazione = @p0", numero)
        Azienda.Campo("VariabiliComuni", "N_transizione") = numero
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.Campo("VariabiliComuni", "Id_Transferhq") = id
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Dim c = Azienda.Maschera("Transferhq_IE")
        Si(Sub() CType(Controllo(c, "Command2"), Button).PerformClick())
        ' The entry's rows are unchanged after the deletion attempt.
        Assert.Equal("110:300-0 200:0-300", Movimenti(numero))
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "select count(*) from transfershq where id = @p0", id).Rows(0)(0)))
    End Sub
End Class

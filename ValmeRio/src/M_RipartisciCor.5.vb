' Loads the ledger rows of one transaction, chosen by the number and site held in
' Controlla_correzione_Buste, keeping only rows whose account has idmastro 1 or 4, and sums their
' deposits and withdrawals into the amount to be distributed. The load handler also fills the
' account, group, site and project pickers, shows the origin project, sites and dates, and checks
' those dates before the form is used. Calcola_balance compares the origin amount in DareOrigine
' or AvereOrigine with that total and rebuilds the panel totals from the per-computer templgg
' table. Azzera resets the entry choices to the default sites and project, and
' ControllaQuadriBilancio sets verofalso when the chosen group and account disagree or are
' missing.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Friend Class M_RipartisciCor
    Inherits System.Windows.Forms.Form

    Private Sub M_RipartisciCor_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormM_RipartisciCor()
        ModuliUniversali.Close_rrcd()
        Non_Possibile = False
        ' Nrmov and C_Sede start from the transaction and site passed in
        ' Controlla_correzione_Buste; the loop below sets them again to the same values on each
        ' row.
        Nrmov.Text = Controlla_correzione_Buste.N_transizioneRipartita
        C_Sede = Controlla_correzione_Buste.Sede_PassaggioRipartita

        'Controllo se la sede amm. è richiesta
        On Error Resume Next
        ' The admin-site picker and its label are shown only when Funzioni.UsaSedeAmm returns
        ' True.
        If Funzioni.UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If


        On Error Resume Next
        Ridimensiona()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Variabili.Ripeti = False
        C_Donor = 0
        ' The same transaction, site and idmastro filter is reused below for DataCombo1, so that
        ' picker offers exactly the accounts of the rows summed here.
        tblinput1 = "SELECT P.* FROM PartitaDoppia P inner join conti c on c.idconto = P.idconto WHERE  "
        tblinput1 = tblinput1 & " numerotransazione = " & Controlla_correzione_Buste.N_transizioneRipartita
        tblinput1 = tblinput1 & " and P.idsede = " & Controlla_correzione_Buste.Sede_PassaggioRipartita
        tblinput1 = tblinput1 & " and (c.idmastro = 1 or c.idmastro = 4) "
        rrcd4.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        LocaleDare = 0
        LocaleAvere = 0
        SedeDare = 0
        SedeAvere = 0
        ' Checking State as well as EOF means a failed Open, passed over by Resume Next, skips the
        ' loop and leaves all four sums at zero. Project, sites, dates, currency and badge are
        ' overwritten on each row, so the last row read supplies them.
        Do While rrcd4.State = ObjectStateEnum.adStateOpen AndAlso rrcd4.EOF = False
            C_progettoOrigine = rrcd4.Fields("idprogetto").Value
            C_progettorendicontoOrigine = rrcd4.Fields("idprogettorendiconto").Value
            C_SedeCompetenzaOrigine = rrcd4.Fields("idsedecompetenza").Value

            DataOrigine.Text = rrcd4.Fields("dataTransazione").Value
            DatareportOrigine.Text = rrcd4.Fields("DataReport").Value
            C_Valuta = rrcd4.Fields("IdValuta").Value

            ' The admin site is taken only when the row has one; otherwise C_SedeAmm keeps its
            ' earlier value.
            C_sedeAmmOrigine = rrcd4.Fields("idsedeamm").Value
            If IsNt(C_sedeAmmOrigine) = False Then
                C_SedeAmm = C_sedeAmmOrigine
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                sedeAmmOriginale.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
            End If
            ' Local-currency and site-currency sums are kept apart; rows depositing 500 and
            ' withdrawing 200 give LocaleDare 500 and LocaleAvere 200.
            LocaleDare = LocaleDare + rrcd4.Fields("importodepositi").Value
            LocaleAvere = LocaleAvere + rrcd4.Fields("importoprelievi").Value
            SedeDare = SedeDare + rrcd4.Fields("eurodepositi").Value
            SedeAvere = SedeAvere + rrcd4.Fields("europrelievi").Value

            If IsNt(rrcd4.Fields("Badge").Value) = False Then N_Badge = rrcd4.Fields("Badge").Value

            Nrmov.Text = rrcd4.Fields("numerotransazione").Value
            Nrmov.Text = Controlla_correzione_Buste.N_transizioneRipartita
            C_Sede = Controlla_correzione_Buste.Sede_PassaggioRipartita

            rrcd4.MoveNext()


        Loop
        ImportoDaRipartire = 0
        ' The amount to split is local deposits minus withdrawals, 500 - 200 = 300 in that
        ' example; the site-currency difference is used only when the local one is null.
        If IsNt(LocaleDare - LocaleAvere) = False Then
            ImportoDaRipartire = CDec(LocaleDare - LocaleAvere)
        Else
            ImportoDaRipartire = CDec(SedeDare - SedeAvere)
        End If

        rrcd4.Close()

        PropOrigine.Text = FormatNumber(0, 2)
        If IsNt(ImportoDaRipartire) = False Then
            TotaleOriginale.Text = FormatNumber(ImportoDaRipartire, 2)
        Else
            TotaleOriginale.Text = FormatNumber(0, 2)
        End If
        CaricaValoriControlli.CaricaCB(DataCombo3, "SELECT  idgruppo, budgetitem + ' ' + dettagli as dettagli ,idmacro,number1 From GruppiCoge where gruppicoge.number1 > 0 ORDER BY budgetitem + ' ' + dettagli", "dettagli", "idgruppo")
        'serve  a caricare il conto di destinazione originale
        sql = "SELECT "
        sql = sql & vbCrLf & " P.idconto"
        sql = sql & vbCrLf & " ,c.nomeconto + ' ' + c.contoreport as conto "
        sql = sql & vbCrLf & " FROM PartitaDoppia P "
        sql = sql & vbCrLf & " inner join conti c on c.idconto = P.idconto WHERE  "
        sql = sql & vbCrLf & " numerotransazione = " & Controlla_correzione_Buste.N_transizioneRipartita
        sql = sql & vbCrLf & " and P.idsede = " & Controlla_correzione_Buste.Sede_PassaggioRipartita
        sql = sql & vbCrLf & " and (c.idmastro = 1 or c.idmastro = 4) "
        sql = sql & vbCrLf & " group by P.idconto,c.nomeconto + ' ' + c.contoreport  "
        sql = sql & vbCrLf & " order by c.nomeconto + ' ' + c.contoreport  "
        CaricaValoriControlli.CaricaCB(DataCombo1, sql, "Conto", "idconto")

        'caricamento sedi 
        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        'Testare il contenuto di C_sede e C_SedeAmm            
        C_SedeC = 0
        ' C_SedeC takes the competence site when one is set, and a missing admin site then falls
        ' back to that competence site.
        If IsNt(C_SedeCompetenza) = False Then C_SedeC = C_SedeCompetenza
        If IsNt(C_SedeC) = True Then
        Else
            If IsNt(C_SedeAmm) And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
        End If
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        sedeAmmOriginale.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
        SedeCompetenzaOrigine.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaOrigine)

        Variabile_passaggio = C_Sede
        Ridimensiona()

        CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID,TitoloBreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null   ORDER BY Titolobreve", "titolobreve", "id")
        On Error Resume Next
        ProgettoOrigineComp.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)
        ProgettoOr.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progettoOrigine)

        On Error Resume Next
        VisualizzaOrigine()
        ProgettoOrigineComp.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)
        ProgettoOr.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progettoOrigine)


        ' A positive amount goes into AvereOrigine and a negative one into DareOrigine as its
        ' absolute value, so 300 gives AvereOrigine 300 and -300 gives DareOrigine 300;
        ' Calcola_balance then checks it against the transaction.
        DareOrigine = CDec("0,00")
        AvereOrigine = CDec("0,00")
        If ImportoDaRipartire > 0 Then
            AvereOrigine = CStr(ImportoDaRipartire)
        Else
            DareOrigine = CStr(ImportoDaRipartire * -1)
        End If
        'Calcolo i saldi e le differenze
        Calcola_balance()

        If IsNt(DareOrigine) = True Then DareOrigine = 0
        If IsNt(AvereOrigine) = True Then AvereOrigine = 0

        ' Both origin amounts are then zeroed and the balance recomputed, so the form opens with
        ' nothing assigned to the origin and the panel totals taken from templgg alone.
        AvereOrigine = CDec("0,00")
        DareOrigine = CDec("0,00")
        Calcola_balance()
        VisualizzaProporzione()


        ' From here errors jump to Errore and show their description, which also covers a date
        ' field that cannot be converted.
        On Error GoTo Errore
        Dim StringaData As Date
        Dim StringaDataReport As Date

        StringaData = DataOrigine.Text
        StringaDataReport = DatareportOrigine.Text
        ' When ControllaDate rejects the dates for the reporting project and site, both are reset
        ' to the day after DataDef as left by DataInizioElaborazione; DateSerial rolls a month end
        ' over, so 31 January becomes 1 February, and the handler exits.
        If ControllaDate(StringaData, StringaDataReport, C_progettorendicontoOrigine, Controlla_correzione_Buste.Sede_PassaggioRipartita) = False Then

            MsgBox(S_WrongDate, MsgBoxStyle.Critical)

            DataInizioElaborazione()
            DataOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
            DatareportOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
            Exit Sub
        End If
        ' Controlla_BustaPaga is only set to True here, never cleared.
        If Controlla_correzione_Buste.VerificaBustePaga() = True Then Controlla_BustaPaga = True

        VisualizzaPrimaRiga()
        On Error Resume Next

        ' The opening balance is Dare minus avere, so 200.00 and 50.00 show 150.00 in saldoeuro.
        Dim SaldoAppoggio As Double = 0
        If IsDBNull(CDbl(Dare.Text)) = False Then SaldoAppoggio = CDbl(Dare.Text)
        If IsDBNull(CDbl(avere.Text)) = False Then SaldoAppoggio = SaldoAppoggio - CDbl(avere.Text)


        saldoeuro.Text = FormatNumber(SaldoAppoggio, 2)
        ' DcBItem shows the account name and report label of C_Conto, or stays empty when no
        ' account is set.
        If IsNt(C_Conto) = False Then
            DcBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        Else
            DcBItem.Text = ""
        End If
        DataOrigine.Focus()
        Exit Sub
Errore:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Clears account, contact, group, donor, amount and text fields, while the site pickers go
    ''' back to C_SedeC and C_SedeAmm and the project to C_ProgettoRendiconto, so those defaults
    ''' carry over to the next entry.
    ''' </summary>
    Private Sub Azzera()

        DcBItem.Text = ""
        C_Conto = 0
        C_Contatto = 0
        C_IdGruppo = 0
        C_Donor = 0

        Importo.Text = 0
        Text1.Text = ""
        DataCombo2.Text = ""
        ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
    End Sub
    Private Sub Calcola_balance()
        Dim EuroDepositiPannello, EuroPrelieviPannello As Double
        Dim Euro_deposito, Euro_Prelievo As Double

        avere.Text = FormatNumber(0, 2)
        Dare.Text = FormatNumber(0, 2)
        ' SedeDare and SedeAvere are reused here to hold the origin amounts, replacing the
        ' site-currency sums from the load handler.
        SedeDare = CDbl(DareOrigine) + 0
        SedeAvere = CDbl(AvereOrigine) + 0

        'controlla che l'importo sedeDare o SEdeAvere siano minori dell'importo della transizione
        If ImportoDaRipartire < 0 Then
            ' For a negative total the sign is flipped only for the comparison and restored after
            ' it: with -300 to split and DareOrigine 350, 350 > 300 raises the warning and
            ' DareOrigine is cut to 300.00.
            ImportoDaRipartire = ImportoDaRipartire * -1

            'controlla che l'importo sedeDare o SEdeAvere siano minori dell'importo della transizione
            If SedeDare > ImportoDaRipartire Then
                MsgBox(S_WrongAmount) 'Importo Errato
                DareOrigine = FormatNumber(ImportoDaRipartire, 2)
            End If
            ImportoDaRipartire = ImportoDaRipartire * -1

        Else
            'controlla che l'importo sedeDare o SEdeAvere siano minori dell'importo della transizione
            If SedeAvere > ImportoDaRipartire Then
                ' On a positive total only AvereOrigine is checked; 400 against 300 shows the
                ' warning and is cut to 300.00.
                MsgBox(S_WrongAmount) 'Importo Errato
                AvereOrigine = FormatNumber(ImportoDaRipartire, 2)
            End If
        End If

        If IsNt(DareOrigine) = False Then AvereOrigine = FormatNumber(0, 2)
        If IsNt(AvereOrigine) = False Then DareOrigine = FormatNumber(0, 2)


        Dim rs As New ADODB.Recordset


        If IsNt(DareOrigine) = False Then avere.Text = FormatNumber(DareOrigine, 2)
        If IsNt(AvereOrigine) = False Then avere.Text = FormatNumber(AvereOrigine, 2)

        ' Sums come from the templgg table named with NomePc; when C_Valuta is 1001 the euro
        ' columns are summed, otherwise the local-currency columns, under the same aliases so the
        ' code below reads both alike.
        If C_Valuta = 1001 Then
            rs.Open("SELECT Sum(euroDepositi) AS SommaDieuroDepositi, Sum(euroPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Else
            rs.Open("SELECT Sum(importoDepositi) AS SommaDieuroDepositi, Sum(importoPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        End If
        ' Both fields start at 0,00 so an empty table, whose sums are null, leaves them at zero.
        Dare.Text = "0,00"
        avere.Text = "0,00"

        If IsNt(rs(0).Value) = False Then
            Euro_deposito = rs.Fields(0).Value
            Dare.Text = FormatNumber(Euro_deposito, 2)
        End If
        If IsNt(rs(1).Value) = False Then
            Euro_Prelievo = rs.Fields(1).Value
            avere.Text = FormatNumber(Euro_Prelievo, 2)
        End If

        On Error GoTo Errore
        rs.Close()

        EuroDepositiPannello = CDbl(Dare.Text) + 0
        EuroPrelieviPannello = CDbl(avere.Text) + 0

        ' Totale is deposits minus withdrawals from the table, e.g. 150.00 - 40.00 = 110.00 in
        ' saldoeuro.
        Totale = (EuroDepositiPannello - EuroPrelieviPannello)

        saldoeuro.Text = FormatNumber(Totale, 2)

        Exit Sub
' Resume Next returns to the step after the failing one, so an error message does not stop the
' balance update.
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Sets verofalso to True when no account or no group is chosen, or when the group's IdMacro
    ''' differs from the account's Idmastro, which also shows a warning; it is False when they
    ''' match.
    ''' </summary>
    Private Sub ControllaQuadriBilancio()
        verofalso = False
        On Error Resume Next
        Dim rs3 As New ADODB.Recordset
        Dim rs4 As New ADODB.Recordset

        If IsNt(C_Conto) = False And IsNt(C_IdGruppo) = False Then
            With rs3
                .Open("select * from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF = False Then
                    .MoveFirst()
                End If
            End With
            With rs4
                .Open("select * from gruppicoge where idgruppo = " & C_IdGruppo, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF = False Then
                    .MoveFirst()
                End If
            End With
        Else
            ' When either id is missing the recordsets were never opened; Resume Next above lets
            ' these Close calls pass, and the result is reported only through verofalso.
            rs3.Close()
            rs4.Close()
            verofalso = True
            Exit Sub
        End If


        ' Only the first row of each query is compared, matching the group's IdMacro against the
        ' account's Idmastro.
        If rs4.Fields("IdMacro").Value <> rs3.Fields("Idmastro").Value Then
            MsgBox(S_WarnNonCompatibile)
            verofalso = True
        Else
            verofalso = False
        End If
        rs3.Close()
        rs4.Close()
    End Sub
End Class

' Prepares a form that splits one double-entry transaction into further entries. On load it
' empties this computer's temporary entry table. It then reads every PartitaDoppia row of the
' transaction to collect the origin details and the net amount, fills the lookup lists and shows
' that amount on the debit or credit side. Calcola_balance checks the entered origin amount
' against the net and shows the temporary table's net minus that amount as the balance.
' ControllaQuadriBilancio sets verofalso when the origin account and its group do not match.
Option Explicit On

Partial Friend Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form

    Private Sub M_Partitadoppia_RipartisciPatr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        TraduciFormM_partitadoppia_RipartisciPatr()

        ' Each computer uses its own temporary table named with NomePc, so emptying it starts the
        ' split with no entries, and the balance later sums only rows added in this session.
        EseguiSqlComm("delete  from templgg" & NomePc)
        Close_rrcd()
        Nrmov.Text = N_transizioneRipartita
        C_Sede = Sede_PassaggioRipartita

        ' From here on, runtime errors while reading fields or lookups are skipped, and the next
        ' statement runs.
        On Error Resume Next

        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If
        On Error Resume Next

        Me.Cursor = Cursors.Default

        C_contattoOrigine = 0
        C_Donor = 0

        tblinput1 = "SELECT * FROM PartitaDoppia WHERE  "
        tblinput1 &= " idtransazione = " & Id_Transazione
        rrcd4.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        LocaleDare = 0
        LocaleAvere = 0
        SedeDare = 0
        SedeAvere = 0

        On Error Resume Next
        ' A transaction can span several rows. The amounts are summed over all of them, but the
        ' origin fields, number and site are overwritten on each pass, so the last row read
        ' supplies their values.
        Do While rrcd4.EOF = False

            C_contattoOrigine = rrcd4.Fields("idContatto").Value
            C_ContoOrigine = rrcd4.Fields("idconto").Value
            C_IdGruppoOrigine = rrcd4.Fields("IdGruppo").Value
            C_progettoOrigine = rrcd4.Fields("idprogetto").Value
            C_progettorendicontoOrigine = rrcd4.Fields("idprogettorendiconto").Value

            C_SedeCompetenzaOrigine = rrcd4.Fields("idsedecompetenza").Value
            DataOrigine.Text = rrcd4.Fields("dataTransazione").Value
            DatareportOrigine.Text = rrcd4.Fields("DataReport").Value

            C_ValutaOrigine = rrcd4.Fields("IdValuta").Value
            C_sedeAmmOrigine = rrcd4.Fields("idsedeamm").Value
            If IsNt(C_sedeAmmOrigine) = False Then
                C_SedeAmm = C_sedeAmmOrigine
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
            End If


            LocaleDare += rrcd4.Fields("importodepositi").Value
            LocaleAvere += rrcd4.Fields("importoprelievi").Value

            SedeDare += rrcd4.Fields("eurodepositi").Value
            SedeAvere += rrcd4.Fields("europrelievi").Value

            Nrmov.Text = rrcd4.Fields("numerotransazione").Value
            N_transizioneRipartita = rrcd4.Fields("numerotransazione").Value
            Sede_PassaggioRipartita = rrcd4.Fields("idsede").Value

            Nrmov.Text = N_transizioneRipartita
            C_Sede = Sede_PassaggioRipartita
            rrcd4.MoveNext()
        Loop

        ImportoDaRipartire = 0


        ' This is the net in local currency, deposits minus withdrawals; the site-currency net is
        ' used only when IsNt judges the local difference empty. Example: deposits 150 and
        ' withdrawals 50 give 100.
        If IsNt(LocaleDare - LocaleAvere) = False Then
            ImportoDaRipartire = CDec(LocaleDare - LocaleAvere)
        Else
            ImportoDaRipartire = CDec(SedeDare - SedeAvere)
        End If
        rrcd4.Close()

        If IsNt(ImportoDaRipartire) = False Then
            TotaleOriginale.Text = FormatNumber(ImportoDaRipartire, 2)
            PropOrigine.Text = FormatNumber(100, 2)
        Else
            TotaleOriginale.Text = FormatNumber(0, 2)
            PropOrigine.Text = FormatNumber(0, 2)
        End If

        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        ' "=" binds tighter than "And", so this reads: if the admin site is empty and the
        ' competence site is present, the admin site takes the competence site.
        If IsNt(C_SedeAmm) And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        If IsNt(C_SedeC) = False Then SedeCompetenzaOrigine.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        Variabile_passaggio = C_Sede

        CaricaCB(DcProgetto, "SELECT ID,TitoloBreve, Description, Type, Number From progetti " & " where chiuso=0 or chiuso is null " & " ORDER BY Titolobreve", "titolobreve", "id")
        On Error Resume Next

        ProgettoOrigine.Text = CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)


        On Error Resume Next

        VisualizzaOrigine()
        Riga.Text = Id_Transazione
        N_riga = 0

        DataOrigine.Focus()

        DareOrigine.Text = "0,00"
        AvereOrigine.Text = "0,00"

        ' A positive net goes to the credit box, and a zero or negative net goes to the debit box
        ' as a positive figure. With the 100 above, AvereOrigine shows 100,00 and DareOrigine
        ' 0,00.
        If ImportoDaRipartire > 0 Then
            AvereOrigine.Text = FormatNumber(ImportoDaRipartire, 2)
        Else
            DareOrigine.Text = FormatNumber(ImportoDaRipartire * -1, 2)
        End If
        Calcola_balance()


        If IsNt(DareOrigine.Text) Then DareOrigine.Enabled = False
        If IsNt(AvereOrigine.Text) Then AvereOrigine.Enabled = False

        ' If the date texts cannot be converted, control jumps to L0 and the date check is skipped
        ' instead of ending the load.
        On Error GoTo L0
        If ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            DataInizioElaborazione()
            ' DateSerial carries an overflowing day into the next month, so a DataDef of 31
            ' January gives 1 February.
            DataOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Microsoft.VisualBasic.DateAndTime.Day(DataDef) + 1)
            DatareportOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Microsoft.VisualBasic.DateAndTime.Day(DataDef) + 1)
            Exit Sub
        End If
L0:
        On Error GoTo L1
        On Error Resume Next
        Ridimensiona()
        RidimensionaTemp()
        Exit Sub
L1:
        Resume Next

    End Sub

 

    ''' <summary>
    ''' Clears the description and shows the admin site held in C_SedeAmm again.
    ''' </summary>
    Private Sub Azzera()


        Description.Text = ""

        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

    End Sub


    ''' <summary>
    ''' Computes the remaining balance as the net of the temporary rows minus the origin amount,
    ''' capping the origin amount at the amount to split.
    ''' </summary>
    Private Sub Calcola_balance()

        Dim INCOMEvalori, CostiValori As Double
        avere.Text = FormatNumber(0, 2)
        Dare.Text = FormatNumber(0, 2)

        ' Adding 0 turns the box text into a number so it can be compared with the amount.
        SedeDare = DareOrigine.Text + 0
        SedeAvere = AvereOrigine.Text + 0

        ' Compares against the amount as positive and then restores its sign, so later calls check
        ' the debit again; an entered debit above it is reset to the full amount.
        If ImportoDaRipartire < 0 Then
            ImportoDaRipartire *= -1
            If SedeDare > ImportoDaRipartire Then

                MsgBox(S_WrongAmount())
                DareOrigine.Text = FormatNumber(ImportoDaRipartire, 2)
                DareOrigine.Enabled = True
                DareOrigine.Focus()
            End If
            ImportoDaRipartire = ImportoDaRipartire * -1
        Else
            ' For a zero or positive amount, an entered credit above it is reset to the full
            ' amount, re-enabled and focused.
            If SedeAvere > ImportoDaRipartire Then
                MsgBox(S_WrongAmount())
                AvereOrigine.Text = FormatNumber(ImportoDaRipartire, 2)
                AvereOrigine.Enabled = True
                AvereOrigine.Focus()
            End If
        End If


        ' Only one side may hold a value: a filled debit clears the credit, and then a filled
        ' credit clears the debit.
        If IsNt(DareOrigine.Text) = False Then AvereOrigine.Text = FormatNumber(0, 2)
        If IsNt(AvereOrigine.Text) = False Then DareOrigine.Text = FormatNumber(0, 2)
        Dim rc As New ADODB.Recordset
        If IsNt(DareOrigine) = False And IsNt(AvereOrigine) = False Then DareOrigine.Focus()
        If IsNt(DareOrigine.Text) = False Then avere.Text = FormatNumber(DareOrigine.Text, 2)
        If IsNt(AvereOrigine.Text) = False Then avere.Text = FormatNumber(AvereOrigine.Text, 2)

        ' The currency code chooses which pair of columns is summed, either the site-currency
        ' (euro) ones or the local-currency ones. Both pairs get the same aliases, so the code
        ' below reads them the same way.
        If C_Valuta = 1001 Then
            rc.Open("SELECT Sum(euroDepositi) AS SommaDieuroDepositi, Sum(euroPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Else
            rc.Open("SELECT Sum(importoDepositi) AS SommaDieuroDepositi, Sum(importoPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        End If
        ' When the temporary table has no rows, the sum has no value and the net is shown as 0,00.
        If IsNt(rc.Fields(0).Value) = False Then
            Dare.Text = FormatNumber(rc.Fields(0).Value - rc.Fields(1).Value + 0, 2)
        Else
            Dare.Text = "0,00"
        End If

        rc.Close()

        CostiValori = Dare.Text + 0
        INCOMEvalori = avere.Text + 0

        ' Example: temporary rows netting 60 against an origin amount of 100 give a balance of
        ' -40,00.
        Totale = CostiValori - INCOMEvalori
        saldoeuro.Text = FormatNumber(Totale, 2)

    End Sub
    ''' <summary>
    ''' Sets verofalso True when the origin account or group is missing, or when the group's IdMacro
    ''' differs from the account's Idmastro, and warns the user in the mismatch case; otherwise it
    ''' sets verofalso False.
    ''' </summary>
    Private Sub ControllaQuadriBilancio()

        verofalso = False

        On Error Resume Next

        Dim rco, rci As New ADODB.Recordset


        If IsNt(C_ContoOrigine) = False And IsNt(C_IdGruppoOrigine) = False Then

            With rco
                .Open("select * from conti where idconto = " & C_ContoOrigine, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF = False Then .MoveFirst()
            End With


            With rci
                .Open("select * from gruppicoge where idgruppo = " & C_IdGruppoOrigine, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF = False Then .MoveFirst()
            End With

        Else
            ' Without both origin codes no comparison can be made, and the check counts as failed.
            rco.Close()
            rci.Close()
            verofalso = True
            Exit Sub
        End If


        ' Compares the first records of the two lookups; the pair passes only when the two codes
        ' are equal.
        If rci.Fields("IdMacro").Value <> rco.Fields("Idmastro").Value Then
            MsgBox(S_WarnNonCompatibile())
            verofalso = True
        Else
            verofalso = False
        End If

        rco.Close()
        rci.Close()

    End Sub


End Class

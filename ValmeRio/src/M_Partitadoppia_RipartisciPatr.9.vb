' Turns each remaining row of the recordset rrcd0 into a pair of balancing postings in rrcd4. One
' posting goes to the transit account C_contoTransitorio and the other to the row's own account,
' and the debit and credit sides are chosen by whether AvereOrigine or DareOrigine holds text.
' Each posted row also gets a link row in partitadoppiaCollegate, and every row gets a link in
' PartitaDoppiaRipartizioni and is stamped with the transaction number iii. The recordsets and
' values such as iii, N_Origine and Id_SedeGlobale are class-level state: rrcd0 and rrcd4 must
' already be open and updatable, and rrcd3 must be closed before the call. Importo_Enter prefills
' the amount box with the negated euro balance.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Works from rrcd0's current position to EOF. A row with no euro deposit amount is only
    ''' stamped and linked. Any other row also gets a partitadoppiaCollegate record and two rrcd4
    ''' postings. Because AddNew is called on rrcd4 without opening it, rrcd4 must be open before
    ''' this runs.
    ''' </summary>
    Private Sub MemorizzaContabilità()
        ' A single Recordset object created once and reused as rrcd2 for the
        ' PartitaDoppiaRipartizioni lookup in every iteration.
        Dim rrcd8 As New ADODB.Recordset

        Do While rrcd0.EOF = False

            ' inserisco PRIMA banca CLIENTE

            ' inserito importo in euro?
            If IsNt(rrcd0.Fields.Item("eurodepositi").Value) = True Then GoTo NonInserireCCRegolazione
            ' Rows whose eurodepositi is empty have already jumped past this block. From here on,
            ' iii is the transaction number written on each row this iteration produces.
            AggiornaProgressivoPrimaNotaserie(iii)
            'inserimento base che in caso di parziali userò solo x passaggi
            With rrcd3
                ' rrcd3 is opened and closed within each iteration, so it must be closed on entry;
                ' opening an already open recordset raises an error.
                sql = "select * from partitadoppiaCollegate"
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                .AddNew()
                .Fields("Form").Value = VB.Left(Me.Name, 100)
                ' All four link numbers start at 0 so unused slots hold 0 rather than null; only
                ' the first two are then filled, and only when N_Origine and iii are present.
                .Fields("numerotransazione").Value = 0
                .Fields("numerotransazione1").Value = 0
                .Fields("numerotransazione2").Value = 0
                .Fields("numerotransazione3").Value = 0
                If IsNt(N_Origine) = False Then .Fields("numerotransazione").Value = N_Origine
                If IsNt(iii) = False Then .Fields("numerotransazione1").Value = iii
                .Fields("idsede").Value = Id_SedeGlobale
                .Update()
                .Close()
            End With
            'inserimento 1
            With rrcd4
                ' First posting, on the transit account. Its side is the opposite of the second
                ' posting's side, so together the pair balances.
                .AddNew()

                rrcd4.Fields("idsedeamm").Value = rrcd0.Fields.Item("idsedeamm").Value
                rrcd4.Fields("dataTransazione").Value = rrcd0.Fields.Item("dataTransazione").Value
                rrcd4.Fields("Description").Value = rrcd0.Fields.Item("Description").Value


                rrcd4.Fields("idContatto").Value = 0

                rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields.Item("idsedecompetenza").Value

                ' INSERISCO IL NUOVO IMPORTO LIVELLO
                If IsNt(AvereOrigine.Text) = False Then
                    ' With AvereOrigine filled, the source amount goes on the withdrawal
                    ' (prelievi) side; with only DareOrigine filled (next branch), it goes on the
                    ' deposit side. If both are empty, no amount column is assigned here. IdValuta
                    ' 1001 takes the euro amount directly and zeroes the currency columns.
                    If rrcd0.Fields.Item("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = rrcd0.Fields.Item("eurodepositi").Value
                    Else
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = rrcd0.Fields.Item("importodepositi").Value
                        ' Both euro columns are converted at the DatareportOrigine date in
                        ' ValutaOrigine, so the zero side converts 0 and only the filled side
                        ' carries a value.
                        rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields.Item("importoprelievi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                        rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields.Item("importodepositi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                    End If
                Else
                    If IsNt(DareOrigine.Text) = False Then
                        If rrcd0.Fields.Item("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = 0
                            rrcd4.Fields("eurodepositi").Value = rrcd0.Fields.Item("eurodepositi").Value
                            rrcd4.Fields("europrelievi").Value = 0
                        Else
                            rrcd4.Fields("importodepositi").Value = rrcd0.Fields.Item("importodepositi").Value
                            rrcd4.Fields("importoprelievi").Value = 0
                            rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields.Item("importoprelievi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                            rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields.Item("importodepositi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                        End If
                    End If
                End If

                ' A negative amount is moved to the opposite column as a positive value. For
                ' example, europrelievi -50 becomes eurodepositi 50 with europrelievi 0. Each of
                ' the four checks reads the values left by the one before it.
                If rrcd4.Fields.Item("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If

                If rrcd4.Fields.Item("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If

                ' idconto must be set before these lookups, because IdGruppo and idprogetto are
                ' derived from it through Conto_Collegato and Progetto_Collegato.
                rrcd4.Fields("idconto").Value = C_contoTransitorio
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)

                rrcd4.Fields("IdValuta").Value = rrcd0.Fields.Item("IdValuta").Value
                rrcd4.Fields("DataReport").Value = rrcd0.Fields.Item("DataReport").Value

                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                'carico altri dati

                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields.Item("idconto").Value)

                ' iii and Nrmov tie this posting, its partner and the link rows together.
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("Ref_Nr").Value = Nrmov.Text

                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields.Item("idprogettorendiconto").Value
                rrcd4.Fields("idprogettoadmin").Value = 0
                rrcd4.Fields("Spunta").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("definito").Value = 0

                ' On Error Resume Next stays in force for the rest of the procedure, including
                ' later loop passes, so any later failure is ignored and execution continues at
                ' the next statement.
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                ' For IdValuta 1001 the currency columns are copied from the already normalised
                ' euro columns, so both pairs hold the same figures.
                If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value

                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0

                ' The first posting is committed here because the AddNew that follows starts a new
                ' record.
                .Update()

                ' Second posting, on the source row's account. Example: eurodepositi 200, IdValuta
                ' 1001 and AvereOrigine filled give the transit row europrelievi 200 and this row
                ' eurodepositi 200.
                .AddNew()

                rrcd4.Fields("idsedeamm").Value = rrcd0.Fields.Item("idsedeamm").Value
                rrcd4.Fields("dataTransazione").Value = rrcd0.Fields.Item("dataTransazione").Value
                rrcd4.Fields("Description").Value = rrcd0.Fields.Item("Description").Value


                rrcd4.Fields("idContatto").Value = 0

                rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields.Item("idsedecompetenza").Value

                ' INSERISCO IL NUOVO IMPORTO LIVELLO
                If IsNt(AvereOrigine.Text) = False Then
                    ' Sides are mirrored from the first posting: AvereOrigine puts the amount on
                    ' deposits here, while DareOrigine puts it on withdrawals.
                    If rrcd0.Fields.Item("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields.Item("eurodepositi").Value
                        rrcd4.Fields("europrelievi").Value = 0
                    Else
                        rrcd4.Fields("importodepositi").Value = rrcd0.Fields.Item("importodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields.Item("importoprelievi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                        rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields.Item("importodepositi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                    End If
                Else
                    If IsNt(DareOrigine.Text) = False Then
                        If rrcd0.Fields.Item("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = 0
                            rrcd4.Fields("eurodepositi").Value = 0
                            rrcd4.Fields("europrelievi").Value = rrcd0.Fields.Item("eurodepositi").Value
                        Else
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields.Item("importodepositi").Value
                            rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields.Item("importoprelievi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                            rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields.Item("importodepositi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                        End If
                    End If
                End If

                ' The same negative-to-opposite-column normalisation as for the first posting,
                ' applied in the same order.
                If rrcd4.Fields.Item("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If

                If rrcd4.Fields.Item("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If

                rrcd4.Fields("Spunta").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("definito").Value = 0
                ' The account comes from the source row; IdGruppo and idprogetto then follow it
                ' through the same lookups used for the first posting.
                rrcd4.Fields("idconto").Value = rrcd0.Fields.Item("idconto").Value
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)
                ' Unlike the transit posting, which gets 0, this posting keeps the source row's
                ' idprogettoadmin.
                rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields.Item("idprogettoadmin").Value
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields.Item("IdValuta").Value
                rrcd4.Fields("DataReport").Value = rrcd0.Fields.Item("DataReport").Value

                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                'carico altri dati

                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields.Item("idconto").Value)

                rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields.Item("idsedecompetenza").Value

                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("Ref_Nr").Value = Nrmov.Text

                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields.Item("idprogettorendiconto").Value

                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                ' The same mirroring of euro figures into the currency columns as for the first
                ' posting, done before the Update below.
                If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value

                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
                .Update()

            End With
' Skipped rows also land here, so the progress update, the stamping and the
' PartitaDoppiaRipartizioni link apply to every rrcd0 row.
NonInserireCCRegolazione:
            'Controllo parziali importi

            If (Passi + Absolute_Positione) < ProgressBar1.Maximum Then Absolute_Positione = Passi + Absolute_Positione
            ' The bar advances by Passi only while the total stays under Maximum. With Maximum
            ' 100, position 95 and Passi 10, it stays at 95 instead of exceeding the maximum.
            ProgressBar1.Value = Absolute_Positione

            ' The source row is marked with the transaction number; the change is saved by
            ' rrcd0.Update further down in the same iteration.
            rrcd0.Fields("numerotransazione").Value = iii
CprossimoScrittura:

            ' rrcd2 is rebound to the same rrcd8 object on every pass; setting rrcd2 to Nothing
            ' afterwards leaves rrcd8 available for the next pass.
            Dim rrcd2 As ADODB.Recordset = rrcd8

            ' Looks up the split link by its four keys: transaction number, office, origin
            ' transaction number and origin office.
            sql = " Select * from  PartitaDoppiaRipartizioni"
            sql = sql & vbNewLine
            sql = sql & " where "
            sql = sql & vbNewLine
            sql = sql & " numerotransazione = " & iii
            sql = sql & vbNewLine
            sql = sql & " and idsede =" & Id_SedeGlobale
            sql = sql & vbNewLine
            sql = sql & " and NumeroTransazioneOrigine = " & N_transizioneRipartita
            sql = sql & vbNewLine
            sql = sql & " and IdSedeOrigine = " & Sede_PassaggioRipartita

            rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' A link is inserted only when none exists yet, so processing the same transaction
            ' again does not duplicate it.
            If rrcd2.EOF Then
                rrcd2.AddNew()
                rrcd2.Fields("numerotransazione").Value = iii
                rrcd2.Fields("idsede").Value = Id_SedeGlobale
                rrcd2.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
                rrcd2.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
                rrcd2.Update()
            End If
            rrcd2.Close()
            rrcd2 = Nothing

            ' Saving before MoveNext is required, because moving off the row is where the stamped
            ' number would otherwise be handled implicitly.
            rrcd0.Update()

            rrcd0.MoveNext()
        Loop
L0:
        ' Once rrcd0 is exhausted, the recordsets are released through Close_rrcd.
        Close_rrcd()
        Exit Sub
        Resume L0
        Command1_Click(Command1, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' When the amount box gains focus, both dates are checked first: an invalid Data or
    ''' Data_report sends focus back to that box and skips the prefill.
    ''' </summary>
    Private Sub Importo_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles Importo.Enter
        If Not IsDate(Data.Text) Then
            Data.Focus() : Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Data_report.Focus() : Exit Sub
        End If
        If IsNt(Importo.Text) = True Then
            ' Only an empty amount is prefilled, with the euro balance negated and rounded to two
            ' decimals; for example saldoeuro 120.5 gives -120.50, in the regional number format.
            If IsNt(saldoeuro.Text) = False Then Importo.Text = FormatNumber((CDbl(saldoeuro.Text) + 0) * -1, 2)
        End If
        With Importo
            ' Selecting all the text means typing replaces the prefilled value instead of
            ' appending to it.
            .Select(0, Len(.Text))
        End With
    End Sub

End Class

' Builds the rows of the temporary table TempLggMR plus NomePc, which split an existing
' transaction, then rebalances the reversing row and recomputes percentages. Salvataggio validates
' the form's sites, account, badge and dates. It then adds or edits one row through the shared
' ADODB recordset rrcd1 and runs UPDATEs over the whole table on connection cn. SalvataggioStorno
' checks the origin dates, writes them onto every row of the same table and then calls
' Ridimensiona. Controlla_data runs the same date checks on the form fields alone. Salvataggio and
' SalvataggioStorno report failure by setting the shared Errore flag rather than by returning a
' value.
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Friend Class M_RipartisciCorMR
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Written to dataFattura on every saved row; nothing in this file assigns it, so the row gets
	''' whatever value it holds when Salvataggio runs.
	''' </summary>
	Dim DataFattura As Date
	''' <summary>
	''' Chooses between insert and edit in Salvataggio: when IsNothing.IsNt treats it as empty a new
	''' row is added, otherwise it is matched against IDTransazione.
	''' </summary>
	Dim N_riga As Double


    Private Sub Salvataggio()

        ' Reset here because every exit below that stops the save sets it back to True.
        Errore = False
        'prima transazione

        If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
            Errore = True
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then ComboSedeAmm.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_SedeAmm) Then
            Errore = True
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else

                ComboSede.Focus()
            End If
            Exit Sub
        End If

        If IsNothing.IsNt(C_Conto) Then
            Errore = True
            DcBItem.Focus()
            Exit Sub
        End If


        ' The badge is looked up from the contact only for accounts that use badges; the next
        ' check rejects the save if none was found.
        If F_UsaBadge(C_Conto) And Not IsNothing.IsNt(C_Contatto) Then
            N_Badge = F_Badge(C_Contatto)
        End If


        If F_UsaBadge(C_Conto) And IsNothing.IsNt(N_Badge) Then
            Errore = True

            MsgBox(S_WarnBadge)
            DataCombo2.Focus()
            Exit Sub
        End If
        ' Both dates must parse before CDate converts them further down; if either fails, the
        ' routine exits with Errore set and shows no message.
        If IsDate(Data.Text) = False Then
            Errore = True
            Exit Sub
        End If

        If IsDate(Data_report.Text) = False Then
            Errore = True
            Exit Sub
        End If

        If IsNothing.IsNt(C_Conto) Then

            Errore = True
            MsgBox(S_MancaConto)
            Exit Sub
        End If
        If IsNothing.IsNt(C_SedeC) Then

            Errore = True
            ComboSede.Focus()
            Exit Sub
        End If
        ' Project ids above 10000001 take the competence site from the project. Any other value,
        ' including an empty one, falls back to the administrative site and overwrites what
        ' C_SedeC held.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
        Else
            C_SedeC = C_SedeAmm
        End If


        Dim DataMese As Date = CDate(Data.Text)

        Dim DataRep As Date = CDate(Data_report.Text)

        If ControllaDate(DataMese, DataRep, C_ProgettoRendiconto, Sede_PassaggioRipartita) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Data.Focus()
            Exit Sub
        End If

        ' New rows get numerotransazione and idsede 0 and carry the references to the original
        ' transaction and its reversal, which the table-wide UPDATEs below rely on.
        If IsNothing.IsNt(N_riga) Then
            TblInput = "Select * from TempLggMR" & NomePc & " "
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            rrcd1("numerotransazione").Value = 0
            rrcd1("idsede").Value = 0
            rrcd1("Ref_Nr").Value = N_transizioneRipartita
            rrcd1("NumeroTransazioneOrigine").Value = N_transizioneRipartita
            rrcd1("IdSedeorigine").Value = Sede_PassaggioRipartita
            rrcd1("NumeroTransazioneStorno").Value = N_transizioneStorno
            rrcd1("IdSedeStorno").Value = Sede_PassaggioStorno
        Else
            TblInput = "Select * from TempLggMR" & NomePc & " where IDTransazione=" & N_riga
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If
        rrcd1("idsedeamm").Value = C_SedeAmm
        rrcd1("idsedecompetenza").Value = C_SedeC
        rrcd1("dataTransazione").Value = Data.Text
        rrcd1("dataFattura").Value = DataFattura
        rrcd1("idconto").Value = C_Conto
        rrcd1("idContatto").Value = 0
        Dim IdContoRiga As Double = rrcd1("idconto").Value
        ' An account linked to a project above 10000001 overrides the form's project for
        ' idprogettorendiconto, while idprogetto always stores the linked value.
        If (Progetto_Collegato(IdContoRiga)) > 10000001 Then
            rrcd1("idprogettorendiconto").Value = Progetto_Collegato(IdContoRiga)
        Else
            rrcd1("idprogettorendiconto").Value = C_ProgettoRendiconto
        End If

        rrcd1("idprogetto").Value = Progetto_Collegato(IdContoRiga)
        rrcd1("IdValuta").Value = C_Valuta
        If C_Valuta = 1001 Then
            rrcd1("importodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1("importoprelievi").Value = 0
            rrcd1("eurodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1("europrelievi").Value = 0
        Else
            rrcd1("importodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1("importoprelievi").Value = 0
            rrcd1("eurodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1("europrelievi").Value = 0
        End If
        ' These four checks move a negative value to the opposite column as a positive one. For
        ' example, an Importo of -50 lands as -50 in both deposit columns, and the deposit checks
        ' turn that into 50 withdrawn and 0 deposited.
        If rrcd1("europrelievi").Value < 0 Then
            rrcd1("eurodepositi").Value = rrcd1("europrelievi").Value * -1
            rrcd1("europrelievi").Value = 0
        End If
        If rrcd1("eurodepositi").Value < 0 Then
            rrcd1("europrelievi").Value = rrcd1("eurodepositi").Value * -1
            rrcd1("eurodepositi").Value = 0
        End If
        If rrcd1("importoprelievi").Value < 0 Then
            rrcd1("importodepositi").Value = rrcd1("importoprelievi").Value * -1
            rrcd1("importoprelievi").Value = 0
        End If
        If rrcd1("importodepositi").Value < 0 Then
            rrcd1("importoprelievi").Value = rrcd1("importodepositi").Value * -1
            rrcd1("importodepositi").Value = 0
        End If
        If Not IsNothing.IsNt(Text1.Text) Then
            ' Only the first 60 characters of the description are kept.
            rrcd1("Description").Value = VB.Left(Text1.Text, 60)
        End If
        rrcd1("QuotaPR").Value = Perc.Text
        rrcd1("DataReport").Value = Data_report.Text
        rrcd1("IdGruppo").Value = 0
        ' A failure writing Badge is ignored so the row is still saved; from the next line on,
        ' errors jump to ErroreSalvataggio.
        On Error Resume Next
        rrcd1("Badge").Value = N_Badge
        On Error GoTo ErroreSalvataggio
        rrcd1.Update()
        rrcd1.Close()

        ' ImportoOrigine, and then EuroOrigine, are set on every row to the net amount (deposits
        ' minus withdrawals) of the original transaction at its origin site, counting only lines
        ' whose account has IdMastro 4 or 1.
        sql = "UPDATE TempLggMR" & NomePc
        sql = sql & vbCrLf & " SET  ImportoOrigine = (SELECT SUM(ImportoDepositi-ImportoPrelievi) "
        sql = sql & vbCrLf & " FROM  PARTITADOPPIA P"
        sql = sql & vbCrLf & " INNER JOIN Conti C on C.idconto=P.idconto"
        sql = sql & vbCrLf & " WHERE (C.IdMastro = 4 OR C.IDMastro=1)"
        sql = sql & vbCrLf & " AND NumeroTransazione = " & N_transizioneRipartita
        sql = sql & vbCrLf & " AND P.IdSede = " & Sede_PassaggioRipartita & ")"
        cn.Execute(sql)

        sql = "UPDATE TempLggMR" & NomePc
        sql = sql & vbCrLf & " Set  EuroOrigine = (Select SUM(EuroDepositi-EuroPrelievi) "
        sql = sql & vbCrLf & " FROM  PARTITADOPPIA P"
        sql = sql & vbCrLf & " INNER JOIN Conti C On C.idconto=P.idconto"
        sql = sql & vbCrLf & " WHERE (C.IdMastro = 4 Or C.IDMastro=1)"
        sql = sql & vbCrLf & " And NumeroTransazione = " & N_transizioneRipartita
        sql = sql & vbCrLf & " And P.IdSede = " & Sede_PassaggioRipartita & ")"
        cn.Execute(sql)



        ' The row whose NumeroTransazione equals NumeroTransazioneStorno is balanced against all
        ' the others: its deposits become the sum of their withdrawals, and its withdrawals the
        ' sum of their deposits. For example, rows with 30 and 70 euro deposits give it 100 euro
        ' withdrawals. The subqueries exclude that row, so the order of these four statements does
        ' not change the result.
        sql = " UPDATE TempLggMR" & NomePc
        sql = sql & vbCrLf & " SET EuroDepositi = "
        sql = sql & vbCrLf & " (SELECT Sum(EuroPrelievi) FROM TempLggMR" & NomePc & " TT "
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
        sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"
        cn.Execute(sql)

        sql = " UPDATE TempLggMR" & NomePc
        sql = sql & vbCrLf & " SET EuroPrelievi  = "
        sql = sql & vbCrLf & " (SELECT Sum(EuroDepositi) FROM TempLggMR" & NomePc & " TT "
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
        sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"
        cn.Execute(sql)

        sql = "  UPDATE TempLggMR" & NomePc
        sql = sql & vbCrLf & " SET ImportoDepositi = "
        sql = sql & vbCrLf & " (SELECT Sum(ImportoPrelievi) FROM TempLggMR" & NomePc & " TT "
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
        sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"
        cn.Execute(sql)

        sql = "  UPDATE TempLggMR" & NomePc
        sql = sql & vbCrLf & " SET ImportoPrelievi  = "
        sql = sql & vbCrLf & " (SELECT Sum(ImportoDepositi) FROM TempLggMR" & NomePc & " TT "
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
        sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"
        cn.Execute(sql)

        ' QuotaPR is recomputed for every row as its net amount over the origin amount, in euro or
        ' in the transaction currency depending on C_Valuta. This replaces the value written from
        ' Perc.Text; for example, 30 over 120 gives 25. A zero origin yields NULL through NULLIF
        ' instead of a division error.
        If C_Valuta = 1001 Then
            sql = "UPDATE TempLggMR" & NomePc
            sql = sql & vbCrLf & " SET  QuotaPR = Round((EuroDepositi-EuroPrelievi)/NULLIF(EuroOrigine,0)*100,10) "
            cn.Execute(sql)
        Else
            sql = "UPDATE TempLggMR" & NomePc
            sql = sql & vbCrLf & " SET  QuotaPR = Round((importoDepositi-ImportoPrelievi)/NULLIF(ImportoOrigine,0)*100,10) "
            cn.Execute(sql)
        End If

        ' Negative shares are made positive, so a withdrawal row at -25 stores 25.
        sql = "UPDATE TempLggMR" & NomePc
        sql = sql & vbCrLf & " SET  QuotaPR = QuotaPR*-1 WHERE QuotaPR < 0 "
        cn.Execute(sql)
        Exit Sub

' Cancels any pending edit and closes rrcd1 so the shared recordset can be opened again on the
' next save.
ErroreSalvataggio:
        Errore = True
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        On Error GoTo -1
        On Error Resume Next
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If

    End Sub
    ''' <summary>
    ''' Validates the origin dates against the origin project and site, then stamps them on the
    ''' table. Unlike Salvataggio it never resets Errore, so it can only set it.
    ''' </summary>
    Private Sub SalvataggioStorno()
        'seconda transazione
        ''verifico che la data sia definitiva
        If IsDate(DataOrigine.Text) = False Then
            Errore = True
            Exit Sub
        End If

        If IsDate(DatareportOrigine.Text) = False Then
            Errore = True
            Exit Sub
        End If
        Dim Data As Date
        Dim DataRep As Date

        Data = CDate(DataOrigine.Text)
        DataRep = CDate(DatareportOrigine.Text)

        If ControllaDate(Data, DataRep, C_progettorendicontoOrigine, Sede_PassaggioRipartita) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            DataOrigine.Focus()
            Exit Sub
        End If

        ' These UPDATEs have no WHERE clause, so every row in the table receives the same origin
        ' report and transaction dates.
        sql = "UPDATE TempLggMR" & NomePc & " SET DataReport =" & StringaData(DatareportOrigine.Text)
        cn.Execute(sql)

        sql = "UPDATE TempLggMR" & NomePc & " SET DataTransazione =" & StringaData(DataOrigine.Text)
        cn.Execute(sql)

        ' Errors raised by Ridimensiona are ignored, so the dates written above stay in place even
        ' if it fails.
        On Error Resume Next

        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Checks the transaction date with DataDefinitivaLeggi and then the date pair with
    ''' ControllaDate. An empty transaction or report date ends the check without a message, and
    ''' unlike the save routines it leaves Errore untouched.
    ''' </summary>
    Private Sub Controlla_data()
        If IsNothing.IsNt(Data.Text) Then Exit Sub
        If DataDefinitivaLeggi(CDate(Data.Text)) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Data_report.Text) Then Exit Sub
        If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Sede_PassaggioRipartita) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
    End Sub
End Class

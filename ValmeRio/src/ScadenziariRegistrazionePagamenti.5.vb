' Posts selected supplier payments to the journal. It first stamps the chosen date on every
' selected FornitoriPagamenti row, then reads those rows ordered by supplier, project and site.
' Each row adds one partitadoppia line and one fornitoriratepagamenti history record that links
' the new transaction back to the payment instalment. Consecutive rows share a journal number iii
' until the supplier changes, the project changes, or, for project ids not above 10000001, the
' site changes. At each such change the previous group's running total goes to Aggiorna_pn and a
' new number is taken.
Partial Friend Class ScadenziariRegistrazionePagamenti
    Inherits System.Windows.Forms.Form


    Private Sub Registra_PrimaNota()
        Dim Iddebitore As Double
        Dim IdProgetto As Double
        Dim Importo As Double

        On Error GoTo Errore_Frm_Scadenziari_RegistrazionePagamenti
        ' Marks every currently selected payment with the date typed in Iddata before anything is
        ' read, so the query below and the history rows work on the same selection.
        sql = "Update   FornitoriPagamenti Set DataPagato =" & StringaData(Iddata.Text) & " Where Seleziona =1"

        cn.Execute(sql)
        '******************************
        '***** Pagamenti fornitori ****
        '******************************


        TblInput = "select * from fornitoriratepagamenti where Id =0"
        ' This recordset is opened only to append history records through AddNew further down.
        rrcd25.Open(TblInput, cn, 1, 2)

        ' Reads the selected payments joined to their debt, supplier name and originating
        ' partitadoppia row. Ordering by supplier, then project, then site lets the loop find
        ' group boundaries by comparing each row with the previous one only.
        sql = "SELECT     TOP (100) PERCENT"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"

        sql = sql & vbCrLf & " FornitoriPagamenti.Seleziona,"
        sql = sql & vbCrLf & " FornitoriDebiti.DataEmissione,"
        sql = sql & vbCrLf & " FornitoriDebiti.NumeroFattura,"
        sql = sql & vbCrLf & " FornitoriDebiti.Descrizione,"
        sql = sql & vbCrLf & " FornitoriPagamenti.DataPagamento,"

        sql = sql & vbCrLf & " FornitoriPagamenti.ImportoPagamento,"
        sql = sql & vbCrLf & " FornitoriPagamenti.ImportoPagamentoVal,"
        sql = sql & vbCrLf & " FornitoriPagamenti.TassoC,"
        sql = sql & vbCrLf & " FornitoriPagamenti.IdValuta,"
        sql = sql & vbCrLf & " FornitoriPagamenti.ID , "

        sql = sql & vbCrLf & " FornitoriPagamenti.IdDebito,"

        sql = sql & vbCrLf & " partitadoppia.idprogettoRendiconto,"
        sql = sql & vbCrLf & " partitadoppia.idsedecompetenza,"
        sql = sql & vbCrLf & " FornitoriPagamenti.idFornitore"

        sql = sql & vbCrLf & " From FornitoriDebiti"
        sql = sql & vbCrLf & " Inner Join FornitoriPagamenti ON FornitoriDebiti.IdDebito = FornitoriPagamenti.IdDebito"
        sql = sql & vbCrLf & " Inner Join contatti ON FornitoriPagamenti.IdFornitore = contatti.IdContatto"
        sql = sql & vbCrLf & " Inner Join partitadoppia ON FornitoriPagamenti.idTransazione = partitadoppia.IDTransazione"

        sql = sql & vbCrLf & " WHERE FornitoriPagamenti.Seleziona = 1 "
        sql = sql & vbCrLf & " Order By"

        sql = sql & vbCrLf & " FornitoriPagamenti.idFornitore"
        sql = sql & vbCrLf & " ,partitadoppia.idprogettoRendiconto"
        sql = sql & vbCrLf & " ,partitadoppia.idsedecompetenza"


        rrcd5.Open(sql, cn, 1, 2)


        'tbloutput
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' Opened the same way as rrcd25, as the target for new journal lines.
        rrcd4.Open(Tbloutput1, cn, 1, 2)

        ' Walks to the last record and back before use. P is the bar increment per row: for
        ' example, Maximum 100 and 4 rows gives 25 per row.
        If Not rrcd5.EOF Then
            rrcd5.MoveLast()
            P = ProgressBar1.Maximum / rrcd5.RecordCount
            PP = 0
            ProgressBar1.Visible = True
            rrcd5.MoveFirst()
        End If

        On Error GoTo errore_
        Do While Not rrcd5.EOF


            ' Iddebitore starts at 0, so this branch opens the first group. It fixes the supplier,
            ' project and site keys, obtains the journal number iii and resets the total, without
            ' posting anything yet.
            If Iddebitore = 0 Then
                Iddebitore = rrcd5!idFornitore
                IdProgetto = rrcd5!idprogettorendiconto
                ' Project ids above 10000001 take their site from Sede_progetto; otherwise the
                ' site stored on the originating journal row is kept. The IsNt check keeps a null
                ' project id out of the comparison.
                If Not IsNt(rrcd5!idprogettorendiconto) AndAlso rrcd5!idprogettorendiconto > 10000001 Then
                    C_SedeCompetenza = Sede_progetto(rrcd5!idprogettorendiconto)
                Else
                    C_SedeCompetenza = rrcd5!idsedecompetenza
                End If
                P_AggiornaNrPr(iii, Id_SedeGlobale)


                'funzione che identifica pn unica
                AggiornaProgressivoPrimaNotaserie(iii)
                ' NrIni keeps the first journal number of the run and NrEnd the latest one, so
                ' together they bound the range of numbers produced.
                If IsNt(NrIni) Then
                    NrIni = iii
                End If
                NrEnd = iii
                ' One message per group, showing the supplier name and the number assigned.
                MsgBox(S_I_Nome() & rrcd5!nomesocietà & vbCrLf & S_InfoRcdNr() & iii)

                Importo = 0

            End If

            ' When the supplier changes, the previous group is posted with its own total, project
            ' and supplier. Aggiorna_pn must therefore run before the keys are overwritten.
            If Not Iddebitore = rrcd5!idFornitore Then

                'scrivi pn
                Aggiorna_pn(Importo, IdProgetto, Iddebitore)
                P_AggiornaNrPr(iii, Id_SedeGlobale)

                'funzione che identifica pn unica
                Iddebitore = rrcd5!idFornitore
                IdProgetto = rrcd5!idprogettorendiconto
                If Not IsNt(rrcd5!idprogettorendiconto) AndAlso rrcd5!idprogettorendiconto > 10000001 Then
                    C_SedeCompetenza = Sede_progetto(rrcd5!idprogettorendiconto)
                Else
                    C_SedeCompetenza = rrcd5!idsedecompetenza
                End If

                'funzione che identifica pn unica
                AggiornaProgressivoPrimaNotaserie(iii)
                If IsNt(NrIni) Then
                    NrIni = iii
                End If
                NrEnd = iii
                MsgBox(S_I_Nome() & rrcd5!nomesocietà & vbCrLf & S_InfoRcdNr() & iii)

                Importo = 0

            Else
                ' A different project under the same supplier also closes the group. For example,
                ' rows A/X, A/X, A/Y give one Aggiorna_pn for the two X rows and a new number for
                ' Y.
                If Not IdProgetto = rrcd5!idprogettorendiconto Then


                    'scrivi pn
                    Aggiorna_pn(Importo, IdProgetto, Iddebitore)
                    P_AggiornaNrPr(iii, Id_SedeGlobale)

                    'funzione che identifica pn unica
                    Iddebitore = rrcd5!idFornitore
                    IdProgetto = rrcd5!idprogettorendiconto
                    If Not IsNt(rrcd5!idprogettorendiconto) AndAlso rrcd5!idprogettorendiconto > 10000001 Then
                        C_SedeCompetenza = Sede_progetto(rrcd5!idprogettorendiconto)
                    Else
                        C_SedeCompetenza = rrcd5!idsedecompetenza
                    End If
                    AggiornaProgressivoPrimaNotaserie(iii)
                    If IsNt(NrIni) Then
                        NrIni = iii
                    End If
                    NrEnd = iii
                    MsgBox(S_I_Nome() & rrcd5!nomesocietà & vbCrLf & S_InfoRcdNr() & iii)
                    Importo = 0

                Else
                    ' The site splits groups only when the current project id is not above
                    ' 10000001. For higher ids the site comes from the project and is not
                    ' compared.
                    If Not (IdProgetto > 10000001) AndAlso Not C_SedeCompetenza = rrcd5!idsedecompetenza Then

                        Aggiorna_pn(Importo, IdProgetto, Iddebitore)
                        P_AggiornaNrPr(iii, Id_SedeGlobale)


                        Iddebitore = rrcd5!idFornitore
                        IdProgetto = rrcd5!idprogettorendiconto
                        If Not IsNt(rrcd5!idprogettorendiconto) AndAlso rrcd5!idprogettorendiconto > 10000001 Then
                            C_SedeCompetenza = Sede_progetto(rrcd5!idprogettorendiconto)
                        Else
                            C_SedeCompetenza = rrcd5!idsedecompetenza
                        End If
                        AggiornaProgressivoPrimaNotaserie(iii)
                        If IsNt(NrIni) Then
                            NrIni = iii
                        End If
                        NrEnd = iii
                        MsgBox(S_I_Nome() & rrcd5!nomesocietà & vbCrLf & S_InfoRcdNr() & iii)

                        Importo = 0
                    End If
                End If
            End If


            'prima nota
            Importo = Importo + rrcd5!ImportoPagamento
            ' Each payment row adds one line under the current group's number iii. Its account and
            ' group are looked up from the supplier.
            rrcd4.AddNew()
            rrcd4!idContatto = Iddebitore
            rrcd4!idconto = IdContoRiLeggi(rrcd4!idContatto)
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

            rrcd4!idprogetto = 10000001
            rrcd4!idprogettorendiconto = IdProgetto
            rrcd4!idsedecompetenza = C_SedeCompetenza

            rrcd4!idsedeamm = Id_SedeGlobale
            rrcd4!dataTransazione = Iddata.Text
            rrcd4!idsede = Id_SedeGlobale
            rrcd4!numerotransazione = iii
            rrcd4!Description = "Pagamento " & Strings.Left(rrcd5!descrizione, 50)
            rrcd4!Ref_Nr = Ref_Nr.Text
            rrcd4!importodepositi = 0
            rrcd4!importoprelievi = 0
            rrcd4!europrelievi = 0
            ' The payment amount goes to eurodepositi. The check below moves a negative amount
            ' into europrelievi as a positive value: -50 becomes europrelievi 50 and eurodepositi
            ' 0.
            rrcd4!eurodepositi = rrcd5!ImportoPagamento
            rrcd4!DataReport = Data_report.Text
            rrcd4!IdValuta = 1001
            If rrcd4!europrelievi < 0 Then
                rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
                rrcd4!europrelievi = 0

            End If
            If rrcd4!eurodepositi < 0 Then
                rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
                rrcd4!eurodepositi = 0

            End If

            If rrcd4!importoprelievi < 0 Then
                rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
                rrcd4!importoprelievi = 0

            End If
            If rrcd4!importodepositi < 0 Then
                rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
                rrcd4!importodepositi = 0

            End If
            rrcd4!Spunta = 0
            rrcd4!Correzione = 0
            rrcd4!definito = 0


            If F_UsaBadge(rrcd4!idconto) Then
                rrcd4!Badge = F_Badge(Iddebitore)
            End If
            ' This On Error Resume Next stays in effect for the rest of the procedure, including
            ' later passes of the loop.
            On Error Resume Next

            rrcd4!DValuta = 0
            rrcd4!AValuta = 0

            ' IdValuta was set to 1001 just above, so this branch always runs and copies the euro
            ' columns into importodepositi and importoprelievi.
            If rrcd4!IdValuta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If

            rrcd4!DValuta = rrcd4!importodepositi * 0

            rrcd4!AValuta = rrcd4!importoprelievi * 0
            rrcd4.Update()




            'registra relazione con tabella pagamenti 
            'storicizzazione


            rrcd25.AddNew()
            ' rrcd4 has already been updated, so its idtransazione is read back here to tie the
            ' history row to the journal line just written.
            rrcd25!idtransazione = rrcd4!idtransazione
            rrcd4.Update()

            rrcd25!DataPagato = Iddata.Text
            rrcd25!IdBanca = C_IdConto
            ' The history row is keyed on the instalment id, the debt and the supplier. It also
            ' stores the bank account C_IdConto, both amounts and the rate of the selected
            ' payment.
            rrcd25!IdRata = rrcd5!id
            rrcd25!Idvaluta = rrcd5!Idvaluta
            rrcd25!idDebito = rrcd5!idDebito
            rrcd25!idFornitore = Iddebitore
            rrcd25!ImportoPagato = rrcd5!ImportoPagamento
            rrcd25!ImportoPagatoVal = rrcd5!ImportoPagamentoVal
            rrcd25!TassoC = rrcd5!TassoC
            rrcd25.Update()

            ' PP advances by P per row. If rounding pushes it past Maximum, it wraps back to one
            ' step so that Value stays within the bar's range.
            PP = PP + P
            If PP > ProgressBar1.Maximum Then
                PP = P
            End If
            ProgressBar1.Value = PP


            rrcd5.MoveNext()

        Loop
        ' A group is closed only when a following row differs, so the total of the last group is
        ' posted here after the loop ends.
        If Not IsNt(Importo) Then
            Aggiorna_pn(Importo, IdProgetto, Iddebitore)
        End If

        Close_rrcd()
        Exit Sub

Errore_Frm_Scadenziari_RegistrazionePagamenti:
errore_:
        ' Both error labels share this Resume Next, so a failing statement is skipped and
        ' execution continues with the next one.
        Resume Next

    End Sub

End Class

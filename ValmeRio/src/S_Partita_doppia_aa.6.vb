Imports ADODB

Partial Friend Class S_Partita_doppia_aa
    Inherits System.Windows.Forms.Form
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42353 ' La funzione 'ActiveFormBeforeClose' ha un valore restituito, ma in alcuni punti del codice non viene restituito un valore.
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42353 ' La funzione 'CercaNelDataGrid' ha un valore restituito, ma in alcuni punti del codice non viene restituito un valore.
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42353 ' La funzione 'ActiveFormBeforeClose' ha un valore restituito, ma in alcuni punti del codice non viene restituito un valore.
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42367 ' Poiché non esiste alcuna chiamata alla funzione asincrona, il metodo verrà eseguito in modo sincrono. Usare l'operatore 'Await' per attendere le chiamate alle API non bloccanti oppure considerare l'utilizzo dell'istruzione 'Await' per l'attesa di esecuzione in background.
#Disable Warning BC42108 ' Non è possibile convertire il tipo restituito della funzione di una funzione definita dall'utente in direct cast
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42353 ' La funzione 'CercaNelDataGrid' ha un valore restituito, ma in alcuni punti del codice non viene restituito un valore.
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
#Disable Warning BC42353 ' La funzione 'CercaNelDataGrid' ha un valore restituito, ma in alcuni punti del codice non viene restituito un valore.
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice. Controllare l'assenza di istruzioni Return alla fine della funzione e se tutte le istruzioni Return includono le espressioni da restituire
    Private Sub Aggiorna()
        ' Until the handler below is installed, errors in the checks are ignored and execution
        ' continues.
        On Error Resume Next
        If Not (IsDate(Data.Text)) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Errore = True
        End If
        If Not (IsDate(Data_report.Text)) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data_report.Focus()
            Errore = True
        End If
        ' With no office selected, the entry stops here before any row is written.
        If IsNt(C_SedeCompetenza) Then
            ComboSede.Focus()
            Exit Sub
        End If

        If Not (IsDate(Data_report.Text)) Then
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        Dim D1 As Date, d2 As Date

        ' The first call checks Data against itself. The second checks the pair Data and
        ' Data_report, both against the project and the global office.
        d2 = Data.Text
        D1 = Data.Text
        If Not (ControllaDate(d2, D1, C_progetto_2, Id_SedeGlobale)) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
        D1 = Data.Text
        d2 = Data_report.Text
        If Not (ControllaDate(D1, d2, C_progetto_2, Id_SedeGlobale)) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data_report.Focus()
            Exit Sub
        End If
        ' Only project numbers above 10000001 replace the office chosen in ComboSede with the
        ' project's own office. For 10000001 the chosen office stays.
        If (Not IsNt(C_progetto_2)) And (C_progetto_2 > 10000001) Then
            C_SedeCompetenza = Sede_progetto(C_progetto_2)
        End If


        ' Unless Check3 is ticked, the euro amount is recomputed from account at the Data_report
        ' date. When Check3 is ticked, the euro amount in accountE is kept as entered. Adding 0
        ' coerces the text to a number.
        On Error GoTo errore
        If Not (IsNt(account.Text)) And Not (IsNt(C_Valuta)) Then
            If Not Check3.CheckState = CheckState.Checked Then
                accountE.Text = FormatNumber(F_CambioInforEuro(account.Text + 0, Data_report.Text, DataCombo4.Text), 2)
            End If
        End If

        ' TABELLA PRIMA NOTA
        On Error GoTo errore

        Dim Posizione As Double

        ' Posizione starts at 0. The value it holds after this call becomes numerotransazione on
        ' both rows, which is what pairs the debit line with the credit line.
        AggiornaProgressivoPrimaNota(Posizione)

        '@@@@@@@@@@@@@@@@@@@@@@@@
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' This query serves only to open an updatable keyset for AddNew. None of the rows it
        ' returns are read.
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4("IdSedeAmm").Value = Id_SedeAmm
        rrcd4("dataTransazione").Value = Data.Text
        rrcd4("Description").Value = C_descrizione
        rrcd4("Ref_Nr").Value = Ref_Nr.Text
        If Not IsDBNull(NrPr.Text) Then
            rrcd4("NrPr").Value = NrPr.Text
        End If
        rrcd4("IdValuta").Value = C_Valuta
        rrcd4("dataFattura").Value = DataFattura.Text
        rrcd4("idconto").Value = C_conto_2

        ' The project and group come from the account, so they follow whichever account ends up in
        ' idconto.
        rrcd4("idprogetto").Value = Progetto_Collegato(rrcd4("idconto").Value)
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

        rrcd4("idContatto").Value = C_fornitore_2

        ' On badge accounts the badge replaces the contact, and idContatto is forced to 0.
        If F_UsaBadge(rrcd4("idconto").Value) Then
            rrcd4("Badge").Value = P_BadgeOri
            rrcd4("idContatto").Value = 0
        End If

        ' The debit line books the full amount as deposits, with withdrawals at 0.
        rrcd4("IdProgettoAdmin").Value = 0
        rrcd4("importodepositi").Value = account.Text
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = accountE.Text
        rrcd4("europrelievi").Value = 0

        ' A negative amount moves to the opposite column as a positive value. For example,
        ' accountE = -50 ends as eurodepositi 0 and europrelievi 50. The same applies to the
        ' original-currency pair below.
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
            rrcd4("europrelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
            rrcd4("importodepositi").Value = 0
        End If


        If Not IsNt(NumeroFattura.Text) Then
            rrcd4("NumerofatturaAcquisto").Value = NumeroFattura.Text
        End If
        If Not IsNt(DataFattura.Text) Then
            rrcd4("DataFattura").Value = DataFattura.Text
        End If

        rrcd4("idprogettorendiconto").Value = C_progetto_2

        ' Project 10000001 takes the office chosen on screen. Every other project takes the office
        ' recorded for that project.
        If C_progetto_2 = 10000001 Then
            rrcd4("IdSedeCompetenza").Value = C_SedeCompetenza
        Else
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        End If


        rrcd4("DataReport").Value = Data_report.Text

        rrcd4("idsede").Value = Id_SedeGlobale
        rrcd4("numerotransazione").Value = Posizione
        ' Check3 also marks both rows as Definito, so a ticked entry is both final and uses the
        ' typed euro amount.
        If Check3.CheckState = CheckState.Checked Then
            rrcd4("Definito").Value = True
        Else
            rrcd4("Definito").Value = 0
        End If
        rrcd4("Idpagamento").Value = 0
        rrcd4("Correzione").Value = False
        rrcd4("Spunta").Value = False
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0


        ' When IdValuta is 1001, the original-currency columns are overwritten with the euro
        ' columns. This happens after the sign swap, so the two pairs agree in side and value.
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If

        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        ' The report amounts must be computed after the 1001 overwrite and the sign swap, because
        ' they read the final importo columns. With a rate of 0.5, an importo of 100 gives
        ' Darerendiconto 50 and TassoCambio 2.
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4.Update()
        '@@@@@@@@@@@@@@@@@@@@@@@@@@
        rrcd4.AddNew()
        rrcd4("IdSedeAmm").Value = Id_SedeAmm
        rrcd4("dataTransazione").Value = Data.Text
        rrcd4("Description").Value = C_descrizione
        rrcd4("Ref_Nr").Value = Ref_Nr.Text
        If Not IsDBNull(NrPr.Text) Then
            rrcd4("NrPr").Value = NrPr.Text
        End If
        rrcd4("IdValuta").Value = C_Valuta
        rrcd4("dataFattura").Value = DataFattura.Text
        rrcd4("idconto").Value = C_Conto
        rrcd4("idContatto").Value = C_Contatto
        If F_UsaBadge(rrcd4("idconto").Value) Then
            rrcd4("Badge").Value = N_Badge
            rrcd4("idContatto").Value = 0
        End If

        rrcd4("idprogetto").Value = Progetto_Collegato(rrcd4("idconto").Value)
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

        rrcd4("IdProgettoAdmin").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = account.Text
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = accountE.Text
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
            rrcd4("europrelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
            rrcd4("importodepositi").Value = 0
        End If

        If Not IsNt(NumeroFattura.Text) Then
            rrcd4("NumerofatturaAcquisto").Value = NumeroFattura.Text
        End If
        If Not IsNt(DataFattura.Text) Then
            rrcd4("DataFattura").Value = DataFattura.Text
        End If


        rrcd4("idprogettorendiconto").Value = C_progetto_2
        If C_progetto_2 = 10000001 Then
            rrcd4("IdSedeCompetenza").Value = C_SedeCompetenza
        Else
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        End If


        rrcd4("DataReport").Value = Data_report.Text
        rrcd4("idsede").Value = Id_SedeGlobale
        rrcd4("numerotransazione").Value = Posizione

        If Check3.CheckState = CheckState.Checked Then
            rrcd4("Definito").Value = True
        Else
            rrcd4("Definito").Value = 0
        End If
        rrcd4("Idpagamento").Value = 0
        rrcd4("Correzione").Value = False
        rrcd4("Spunta").Value = False
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0


        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If

        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0


        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4.Update()
        rrcd4.Close()

        ' These steps receive the same Posizione as both rows and run only after both rows have
        ' been saved.
        P_AggiornaLoco(Posizione, Id_SedeGlobale)
        P_AggiornaNrPr(Posizione, Id_SedeGlobale)
        AggiornaScadenziari(Posizione, Id_SedeGlobale, False)

        Nr_record.Text = Posizione

        ' Both rows are already saved at this point. Failing this check only skips preparing the
        ' next entry.
        d2 = Data.Text
        D1 = Data.Text
        If Not (ControllaDate(d2, D1, C_progetto_2, Id_SedeGlobale)) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data_report.Focus()
            Exit Sub
        End If
        Prepara_inserimento()
        VisualizzaTesta()
        Exit Sub
' A failing statement is reported, any pending row is discarded and the entry stops.
errore:
        MsgBox(Err.Description)
        Errore = True
        If rrcd4.State <> ObjectStateEnum.adStateClosed Then
            If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        Exit Sub
    End Sub
End Class

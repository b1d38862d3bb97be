' Posts the closing entries for one charge balance as double-entry lines in partitadoppia, all
' inside one ADO transaction on cn. RegistraCaOng reads two balances and a short title from the
' current row of rrcd0 and builds a description from the closing form. It then appends up to four
' lines through the shared recordset rrcd4, handing each one to Cn_rcd1Update before the next
' AddNew. The lines come in two pairs, each stamped with the number held in iii after a call to
' ErrorHandling.AggiornaProgressivoPrimaNota. The caller must position rrcd0 on the row to close
' and fill the form's date and description fields before calling.
Imports VB = Microsoft.VisualBasic
Imports System.Enum
Imports System.Drawing.Color
Imports ADODB
Partial Module ChiusurPerFineEsModuliReg


    ''' <summary>
    ''' C_Comp and C_Amm fill IdSedeCompetenza and IdSedeAmm on every line, and C_Valuta1 sets the
    ''' currency of all four lines. C_DebitCaOng is the account on lines one and three, and
    ''' C_CreditCaOng is the account on lines two and four. C_progetto is used only by the first
    ''' pair.
    ''' </summary>
    Sub RegistraCaOng(ByVal C_Comp As Double, C_Amm As Double, C_progetto As Double, C_Valuta1 As Double, C_DebitCaOng As Double, C_CreditCaOng As Double)
        ' Any error shows its message, discards the pending line and stops the posting, so the
        ' remaining lines are not attempted and the lines already written are rolled back.
        Dim TransAperta As Boolean = False
        On Error GoTo ErrorHandler


        ' The number left in iii after this call is written as numerotransazione on the first pair
        ' of lines.
        ErrorHandling.AggiornaProgressivoPrimaNota(iii)


        Sede_Passaggio = Identificasede.Id_SedeGlobale
        ' N_TransRR1 is set only when IsNt reports it, so an existing value is kept. N_TransRR2 is
        ' always overwritten with the current number.
        If IsNt(N_TransRR1) Then
            N_TransRR1 = iii
        End If
        N_TransRR2 = iii
        'Inizio locali

        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' The transaction spans every line added below, so both pairs are committed together at
        ' the end or rolled back together by the handler.
        cn.BeginTrans()
        TransAperta = True
        ' rrcd4 serves only to append rows, and the filter on idtransazione = 0 limits which
        ' existing rows are fetched. A keyset cursor with pessimistic locking allows AddNew and
        ' updates on it.
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' ora registro le mie poste di questa banca  
        Dim TassoC As Double
        Dim OneriRendi As Double = 0
        Dim OneriRendiE As Double = 0
        ' Both balances come from the current row of rrcd0. SaldoOneri feeds the importo columns
        ' and SaldoOneriE feeds the euro columns.
        OneriRendi = rrcd0("SaldoOneri").Value
        OneriRendiE = rrcd0("SaldoOneriE").Value
        Dim Descriz As String
        Descriz = ChiusurPerFineEs.DescrizioneCaONG.Text
        Descriz = Descriz & " " & rrcd0("Titolobreve").Value
        ' The text is the form description, a space and the short title, cut to the first 60
        ' characters.
        Descriz = VB.Left(Descriz, 60)
        ' When IsNt flags both balances, nothing is posted, but the transaction is still opened
        ' and committed empty, and the numbering call at the top has already run.
        If IsNt(OneriRendi) = False Or IsNt(OneriRendiE) = False Then

            ' r is just another reference to rrcd4, so setting it to Nothing later neither closes
            ' nor saves the row.
            Dim r As Recordset = rrcd4
            r.AddNew()
            r("idsede").Value = Identificasede.Id_SedeGlobale
            r("numerotransazione").Value = iii
            r("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
            r("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
            r("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
            r("Description").Value = Descriz
            r("Ref_Nr").Value = ""
            r("IdSedeCompetenza").Value = C_Comp
            r("IdSedeAmm").Value = C_Amm
            r("Loco").Value = 1
            r("idprogettorendiconto").Value = C_progetto
            r("IdValuta").Value = C_Valuta1
            ' The first line posts the debit account with the balance on the prelievi side,
            ' charged to C_progetto.
            r("idconto").Value = C_DebitCaOng
            r("IdGruppo").Value = Conto_Collegato(C_DebitCaOng)

            If F_UsaBadge(r("idconto").Value) = True Then
            End If
            r("idContatto").Value = 0
            r("idprogetto").Value = Progetto_Collegato(r("idconto").Value)
            r("Spunta").Value = 0
            r("Correzione").Value = 0
            r("Definito").Value = 1
            ' Every amount column is zeroed before the balance goes in, so whichever side the
            ' balance does not reach stays at 0.
            r("importodepositi").Value = 0
            r("eurodepositi").Value = 0
            r("europrelievi").Value = 0
            r("DValuta").Value = 0
            r("AValuta").Value = 0
            r("Darerendiconto").Value = 0
            r("AvereRendiconto").Value = 0


            r("importoprelievi").Value = OneriRendi
            r("europrelievi").Value = OneriRendiE
            ' A negative balance moves to the opposite side as a positive amount. For example,
            ' OneriRendiE = -150 gives EuroDepositi 150 and EuroPrelievi 0. The paired check
            ' covers the reverse case, so both sides end non-negative.
            If r("EuroPrelievi").Value < 0 Then
                r("EuroDepositi").Value = r("EuroPrelievi").Value * -1
                r("EuroPrelievi").Value = 0
            End If
            If r("EuroDepositi").Value < 0 Then
                r("Europrelievi").Value = r("EuroDepositi").Value * -1
                r("EuroDepositi").Value = 0
            End If
            If r("ImportoPrelievi").Value < 0 Then
                r("ImportoDepositi").Value = r("ImportoPrelievi").Value * -1
                r("ImportoPrelievi").Value = 0
            End If
            If r("ImportoDepositi").Value < 0 Then
                r("importoprelievi").Value = r("ImportoDepositi").Value * -1
                r("ImportoDepositi").Value = 0
            End If
            'valuta Ufficiale
            If r("IdValuta").Value = 1001 Then
                r("ImportoDepositi").Value = r("eurodepositi").Value
                r("importoprelievi").Value = r("europrelievi").Value
            End If

            r("IsoValuta").Value = r("IsoValuta").Value

            ' The rendiconto columns copy the final importo columns, after any sign swap.
            r("Darerendiconto").Value = r("importoDepositi").Value
            r("AvereRendiconto").Value = r("importoprelievi").Value

            ' The rate is the importo total over the euro total, rounded to 6 decimals; 1200
            ' importo against 1000 euro gives 1.2. With a zero euro total, TassoC keeps its
            ' initial 0. This rate, taken from the first line only, is reused on the other three
            ' lines.
            If (r("eurodepositi").Value + r("europrelievi").Value) <> 0 Then
                TassoC = ((r("Darerendiconto").Value + r("AvereRendiconto").Value) / (r("eurodepositi").Value + r("europrelievi").Value))
                TassoC = Math.Round(TassoC, 6)
            End If
            r("TassoCambio").Value = TassoC

            r = Nothing
            ' Each line is passed to Cn_rcd1Update before the next AddNew starts another row on
            ' the same recordset.
            Cn_rcd1Update(rrcd4)
            Dim r2 As Recordset = rrcd4
            r2.AddNew()
            r2("idsede").Value = Identificasede.Id_SedeGlobale
            r2("numerotransazione").Value = iii
            r2("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
            r2("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
            r2("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
            r2("Description").Value = Descriz
            r2("Ref_Nr").Value = ""
            r2("IdSedeCompetenza").Value = C_Comp
            r2("IdSedeAmm").Value = C_Amm
            r2("Loco").Value = 1
            r2("idprogettorendiconto").Value = C_progetto
            r2("IdValuta").Value = C_Valuta1
            ' The second line posts the credit account with the same balance on the depositi side,
            ' so it balances the first line. Correzione is 1 on the credit lines and 0 on the
            ' debit lines.
            r2("idconto").Value = C_CreditCaOng
            r2("IdGruppo").Value = Conto_Collegato(C_CreditCaOng)
            r2("idContatto").Value = 0
            If F_UsaBadge(r2("idconto").Value) = True Then
            End If
            r2("idContatto").Value = 0
            r2("idprogetto").Value = Progetto_Collegato(r2("idconto").Value)
            r2("Spunta").Value = 0
            r2("Correzione").Value = 1
            r2("Definito").Value = 1
            r2("importodepositi").Value = 0 ' segno cambiato importo
            r2("eurodepositi").Value = 0
            r2("europrelievi").Value = 0
            r2("DValuta").Value = 0
            r2("AValuta").Value = 0
            r2("Darerendiconto").Value = 0
            r2("AvereRendiconto").Value = 0
            ' The prelievi columns are zeroed here too, so the balance lands only in the depositi
            ' columns unless the sign checks move it.
            r2("importoprelievi").Value = 0
            r2("europrelievi").Value = 0
            r2("importodepositi").Value = OneriRendi
            r2("eurodepositi").Value = OneriRendiE
            ' This is the same sign swap as on the first line, mirrored: OneriRendi = -80 puts 80
            ' in importoprelievi and 0 in importodepositi.
            If r2("europrelievi").Value < 0 Then
                r2("eurodepositi").Value = r2("europrelievi").Value * -1
                r2("europrelievi").Value = 0
            End If
            If r2("eurodepositi").Value < 0 Then
                r2("europrelievi").Value = r2("eurodepositi").Value * -1
                r2("eurodepositi").Value = 0
            End If

            If r2("ImportoPrelievi").Value < 0 Then
                r2("ImportoDepositi").Value = r2("ImportoPrelievi").Value * -1
                r2("ImportoPrelievi").Value = 0
            End If

            If r2("ImportoDepositi").Value < 0 Then
                r2("importoprelievi").Value = r2("ImportoDepositi").Value * -1
                r2("ImportoDepositi").Value = 0
            End If
            'valuta ufficiale
            If r2("IdValuta").Value = 1001 Then
                r2("ImportoDepositi").Value = r2("eurodepositi").Value
                r2("importoprelievi").Value = r2("europrelievi").Value
            End If

            ' The rate from the first line is copied, not recomputed.
            r2("TassoCambio").Value = TassoC


            r2("IsoValuta").Value = r2("IsoValuta").Value

            r2("Darerendiconto").Value = r2("importoDepositi").Value
            r2("AvereRendiconto").Value = r2("importoprelievi").Value

            r2 = Nothing

            Cn_rcd1Update(rrcd4)

            ' The second pair gets its own number: iii is read again after this call, and
            ' N_TransRR1 and N_TransRR2 follow the same rule as at the top.
            ErrorHandling.AggiornaProgressivoPrimaNota(iii)


            Sede_Passaggio = Identificasede.Id_SedeGlobale
            If IsNt(N_TransRR1) Then
                N_TransRR1 = iii
            End If
            N_TransRR2 = iii
            Dim r3 As Recordset = rrcd4
            r3.AddNew()
            r3("idsede").Value = Identificasede.Id_SedeGlobale
            r3("numerotransazione").Value = iii
            r3("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
            r3("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
            r3("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
            r3("Description").Value = Descriz
            r3("Ref_Nr").Value = ""
            r3("IdSedeCompetenza").Value = C_Comp
            r3("IdSedeAmm").Value = C_Amm
            r3("Loco").Value = 1
            ' The second pair uses the fixed rendiconto project 10000001 in place of C_progetto.
            r3("idprogettorendiconto").Value = 10000001
            r3("IdValuta").Value = C_Valuta1
            r3("idconto").Value = C_DebitCaOng
            r3("IdGruppo").Value = Conto_Collegato(C_DebitCaOng)

            If F_UsaBadge(r3("idconto").Value) = True Then
            End If
            r3("idContatto").Value = 0
            r3("idprogetto").Value = Progetto_Collegato(r3("idconto").Value)
            r3("Spunta").Value = 0
            r3("Correzione").Value = 0
            r3("Definito").Value = 1
            r3("importodepositi").Value = 0
            r3("eurodepositi").Value = 0
            r3("europrelievi").Value = 0
            r3("DValuta").Value = 0
            r3("AValuta").Value = 0
            r3("Darerendiconto").Value = 0
            r3("AvereRendiconto").Value = 0
            r3("importoprelievi").Value = 0

            ' The third line uses the same debit account as the first, but the balance goes to the
            ' depositi side, the opposite of the first line.
            r3("importodepositi").Value = OneriRendi
            r3("eurodepositi").Value = OneriRendiE


            If r3("EuroPrelievi").Value < 0 Then
                r3("EuroDepositi").Value = r3("EuroPrelievi").Value * -1
                r3("EuroPrelievi").Value = 0
            End If
            If r3("EuroDepositi").Value < 0 Then
                r3("Europrelievi").Value = r3("EuroDepositi").Value * -1
                r3("EuroDepositi").Value = 0
            End If
            If r3("ImportoPrelievi").Value < 0 Then
                r3("ImportoDepositi").Value = r3("ImportoPrelievi").Value * -1
                r3("ImportoPrelievi").Value = 0
            End If
            If r3("ImportoDepositi").Value < 0 Then
                r3("importoprelievi").Value = r3("ImportoDepositi").Value * -1
                r3("ImportoDepositi").Value = 0
            End If
            'valuta ufficiale
            If r3("IdValuta").Value = 1001 Then
                r3("ImportoDepositi").Value = r3("eurodepositi").Value
                r3("importoprelievi").Value = r3("europrelievi").Value
            End If

            r3("TassoCambio").Value = TassoC

            r3("IsoValuta").Value = r3("IsoValuta").Value
            r3("Darerendiconto").Value = r3("importoDepositi").Value
            r3("AvereRendiconto").Value = r3("importoprelievi").Value
            r3 = Nothing
            Cn_rcd1Update(rrcd4)

            Dim r4 As Recordset = rrcd4
            r4.AddNew()
            r4("idsede").Value = Identificasede.Id_SedeGlobale
            r4("numerotransazione").Value = iii
            r4("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
            r4("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
            r4("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
            r4("Description").Value = Descriz
            r4("Ref_Nr").Value = ""
            r4("IdSedeCompetenza").Value = C_Comp
            r4("IdSedeAmm").Value = C_Amm
            r4("Loco").Value = 1
            r4("idprogettorendiconto").Value = 10000001
            r4("IdValuta").Value = C_Valuta1
            ' The fourth line posts the credit account with the balance on the prelievi side,
            ' opposite to the second line. The second pair therefore carries the first pair's
            ' amounts with the sides swapped.
            r4("idconto").Value = C_CreditCaOng
            r4("IdGruppo").Value = Conto_Collegato(C_CreditCaOng)
            r4("idContatto").Value = 0
            If F_UsaBadge(r4("idconto").Value) = True Then
            End If
            r4("idContatto").Value = 0
            r4("idprogetto").Value = Progetto_Collegato(r4("idconto").Value)
            r4("Spunta").Value = 0
            r4("Correzione").Value = 1
            r4("Definito").Value = 1
            r4("importodepositi").Value = 0 'segno cambiato importo
            r4("eurodepositi").Value = 0
            r4("europrelievi").Value = 0
            r4("DValuta").Value = 0
            r4("AValuta").Value = 0
            r4("Darerendiconto").Value = 0
            r4("AvereRendiconto").Value = 0
            r4("importoprelievi").Value = 0
            r4("europrelievi").Value = 0
            r4("importoprelievi").Value = OneriRendi
            r4("europrelievi").Value = OneriRendiE
            If r4("europrelievi").Value < 0 Then
                r4("eurodepositi").Value = r4("europrelievi").Value * -1
                r4("europrelievi").Value = 0
            End If
            If r4("eurodepositi").Value < 0 Then
                r4("europrelievi").Value = r4("eurodepositi").Value * -1
                r4("eurodepositi").Value = 0
            End If
            If r4("ImportoPrelievi").Value < 0 Then
                r4("ImportoDepositi").Value = r4("ImportoPrelievi").Value * -1
                r4("ImportoPrelievi").Value = 0
            End If
            If r4("ImportoDepositi").Value < 0 Then
                r4("importoprelievi").Value = r4("ImportoDepositi").Value * -1
                r4("ImportoDepositi").Value = 0
            End If
            'valuta ufficiale
            If r4("IdValuta").Value = 1001 Then
                r4("ImportoDepositi").Value = r4("eurodepositi").Value
                r4("importoprelievi").Value = r4("europrelievi").Value
            End If
            r4("TassoCambio").Value = TassoC

            r4("IsoValuta").Value = r4("IsoValuta").Value

            r4("Darerendiconto").Value = r4("importoDepositi").Value
            r4("AvereRendiconto").Value = r4("importoprelievi").Value

            r4 = Nothing
            Cn_rcd1Update(rrcd4)

        End If
        TassoC = 0
        ' The recordset is closed before CommitTrans, which makes every written line permanent.
        rrcd4.Close()
        cn.CommitTrans()

        Exit Sub

ErrorHandler:
        ' The error is reported only through this message. The Sub then returns normally, so a
        ' caller cannot tell from the call itself that the posting failed.
        MsgBox(Err.Description)
        ' The pending line is discarded, the lines written by this call are rolled back and the
        ' posting stops; rrcd4 is closed so that the next call can open it again.
        If rrcd4.State = ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode = EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        ' TransAperta keeps RollbackTrans from running when the error occurred before BeginTrans,
        ' such as in AggiornaProgressivoPrimaNota, while no transaction was open.
        If TransAperta Then cn.RollbackTrans()
        Exit Sub

    End Sub

End Module

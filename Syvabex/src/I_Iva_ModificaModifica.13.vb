' Computes and checks the totals of a VAT document being edited, and saves one edited line of it
' into a temporary table. CalcolaTotaliPCP zero-fills null amount columns in the per-computer
' table TempLgg plus NomePc, sums signed euro amounts into the form's total boxes grouped by the
' Tipo of the joined IvaTrattamento row, then compares an invoice total with a counterpart total
' to set OraPuoi. Salvataggio validates the form fields one at a time, writes or updates a record
' in NomeTemp, then reloads VAT and counterpart data. Both share the connection cn, the recordsets
' rrcd1 and rrcd30, the sql string and tipoiva, whose value picks the sign of every sum.
Imports System.Data.OleDb
Imports Microsoft.Win32
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Signs follow tipoiva: for A and VR the invoice rows count withdrawals minus deposits and the
    ''' other categories deposits minus withdrawals, while V and AR reverse both. Errors jump to the
    ''' handler at the end, which shows the message and resumes at the next statement.
    ''' </summary>
    Private Sub CalcolaTotaliPCP()
        On Error GoTo errore_CalcolaTotaliPCP
        ' Nulls are set to 0 first because a null in either operand makes that row's difference
        ' null, and SUM then skips the row. With zeros, a row holding only a deposit still counts.
        sql = "UPDATE TempLgg" & NomePc & " set importodepositi=0 where importodepositi is null"
        cn.Execute(sql)
        sql = "UPDATE TempLgg" & NomePc & " set importoprelievi=0 where importoprelievi is null"
        cn.Execute(sql)
        sql = "UPDATE TempLgg" & NomePc & " set eurodepositi=0 where eurodepositi is null"
        cn.Execute(sql)
        sql = "UPDATE TempLgg" & NomePc & " set europrelievi=0 where europrelievi is null"
        cn.Execute(sql)
        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
            End If
        End If
        sql = sql & vbCrLf & " from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        ' Tipo 1 rows form the invoice total. For example, with tipoiva A, withdrawals of 1220 and
        ' deposits of 0 give 1220 shown with two decimals.
        sql = sql & vbCrLf & " where IT.Tipo = 1"

        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The box is reset before the read, so a null sum, meaning no Tipo 1 rows, shows zero
        ' instead of a stale value.
        TotaleFattura.Text = "0,00"
        If Not rrcd30.EOF Then
            If Not IsNt(rrcd30.Fields("euro").Value) Then
                TotaleFattura.Text = FormatNumber(rrcd30.Fields("euro").Value, 2)
            End If
        End If
        rrcd30.Close()

        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
            End If
        End If
        sql = sql & vbCrLf & " from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        ' Tipo 2 to 8 rows are the counterparts, summed with the opposite sign of the invoice
        ' rows.
        sql = sql & vbCrLf & " where IT.Tipo  between 2 and 8"
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A SUM with no GROUP BY returns one row even when nothing matches, so this branch runs
        ' and a null sum leaves the box at zero.
        If Not rrcd30.EOF Then
            TotaleContropartite.Text = "0,00"
            If Not IsNt(rrcd30.Fields("euro").Value) Then
                TotaleContropartite.Text = FormatNumber(rrcd30.Fields("euro").Value, 2)
            End If
        End If
        rrcd30.Close()

        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
            End If
        End If
        sql = sql & vbCrLf & " from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        ' Tipo 99 and 97 feed the deductible VAT box, and Tipo 98 below feeds the non-deductible
        ' one.
        sql = sql & vbCrLf & " where (IT.Tipo  =99 OR IT.Tipo  =97)"

        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd30.EOF Then
            IvaDeducibile.Text = "0,00"
            If Not IsNt(rrcd30.Fields("euro").Value) Then
                IvaDeducibile.Text = FormatNumber(rrcd30.Fields("euro").Value, 2)
            End If
        End If
        rrcd30.Close()

        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
            End If
        End If
        sql = sql & vbCrLf & " from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        sql = sql & vbCrLf & " where IT.Tipo  =98"

        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd30.EOF Then
            IvaNonDed.Text = "0,00"
            If Not IsNt(rrcd30.Fields("euro").Value) Then
                IvaNonDed.Text = FormatNumber(rrcd30.Fields("euro").Value, 2)
            End If
        End If
        rrcd30.Close()

        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(ImportoDepositi-ImportoPrelievi) AS Valuta,"
            sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(ImportoPrelievi-ImportoDepositi) AS Valuta,"
                sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"

            End If
        End If
        sql = sql & vbCrLf & " from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        ' Every Tipo above 1, including 97 to 99, is totalled here in both currency and euro so
        ' that an exchange rate can be derived.
        sql = sql & vbCrLf & " where IT.Tipo  >1"

        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd30.EOF Then
            TotaleCPartite.Text = "0,00"
            TassoCambio.Text = "1,00"
            If Not IsNt(rrcd30.Fields("euro").Value) Then
                TotaleCPartite.Text = FormatNumber(rrcd30.Fields("euro").Value, 2)
            End If
            If Not IsNt(rrcd30.Fields("euro").Value) And Not IsNt(rrcd30.Fields("Valuta").Value) Then
                ' The rate is currency per euro: Valuta 1200 over Euro 1000 gives 1,200000 with
                ' six decimals. A euro sum of zero makes the division fail, and the rate then
                ' stays at 1,00.
                TassoCambio.Text = FormatNumber(rrcd30.Fields("Valuta").Value / rrcd30.Fields("euro").Value, 6)
            End If
        End If
        rrcd30.Close()
        ' OraPuoi stays False unless the comparison below finds the two totals equal. For a
        ' tipoiva outside the four handled values, the comparison is skipped.
        OraPuoi = False
        If tipoiva <> "A" And tipoiva <> "VR" And tipoiva <> "V" And tipoiva <> "AR" Then
            Exit Sub
        End If
        C_TotaleFattura = LeggiC_Totalefattura()
        C_TotaleFattura = System.Math.Round(C_TotaleFattura, 2)
        ' From here on any error is ignored and execution continues, replacing the handler set at
        ' the start.
        On Error Resume Next
        EseguiSqlComm("delete from " & NomeTempTotali)
        sql = "SELECT  Sum(IvaEuro) AS IvaEuro FROM " & NomeTempTotali
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The counterpart total starts from the VAT in NomeTempTotali; a null sum leaves it at 0.
        C_TotaleContropartite = 0
        If Not rrcd1.EOF Then
            If Not IsNt(rrcd1.Fields("IvaEuro").Value) Then
                C_TotaleContropartite = rrcd1.Fields("IvaEuro").Value
            Else
                C_TotaleContropartite = 0
            End If
        Else

        End If
        rrcd1.Close()
        If IsNt(C_TotaleContropartite) Then
            C_TotaleContropartite = 0
        End If
        C_TotaleContropartite = System.Math.Round(C_TotaleContropartite, 2)
        If tipoiva = "A" Or tipoiva = "VR" Then
            ' Adds the taxable amount of NomeTemp rows whose TraIva exceeds 1, signed like the
            ' invoice total for the same tipoiva. This filter is on TraIva itself, not on the
            ' joined Tipo.
            sql = "SELECT Sum(EuroDepositi-EuroPrelievi) AS ImponibileEuro" & " FROM " & NomeTemp & "  WHERE (((" & NomeTemp & " .TraIva)>1))"
        Else
            sql = "SELECT Sum(EuroPrelievi-EuroDepositi) AS ImponibileEuro" & " FROM " & NomeTemp & "  WHERE (((" & NomeTemp & " .TraIva)>1))"
        End If
        On Error Resume Next
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd30.EOF Then
            If Not IsNt(rrcd30.Fields(0).Value) Then
                C_TotaleContropartite += rrcd30.Fields(0).Value
            End If
        End If
        rrcd30.Close()
        C_TotaleContropartite = System.Math.Round(C_TotaleContropartite, 2)
        ' Both sides are rounded to cents so that floating residue does not block the match. For
        ' example, an invoice of 1220,00 against VAT 220,00 plus taxable 1000,00 sets OraPuoi and
        ' moves focus to Command1.
        If C_TotaleContropartite = C_TotaleFattura And Not IsNt(C_TotaleFattura) Then
            OraPuoi = True
            Command1.Focus()

        End If
        Exit Sub
errore_CalcolaTotaliPCP:
        MsgBox(Err.Description)
        ' Resume Next continues after the failing statement, so one failed query does not stop the
        ' remaining totals.
        Resume Next
    End Sub

    ''' <summary>
    ''' The checks run in order and only the first failure is reported. It shows its message,
    ''' focuses the offending control where there is one, sets Errore True, and nothing is written.
    ''' The row is saved only when every check passes.
    ''' </summary>
    Private Sub Salvataggio()
        Dim C As Double
        If Not IsNumeric(C_Valuta) Then
            MsgBox(S_SelCurr, MsgBoxStyle.OkOnly)
            DataCombo3.Enabled = True
            DataCombo3.Focus()
            Errore = True
        ElseIf Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)
            Data.Focus()
            Errore = True
        ElseIf Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)
            Data_report.Focus()
            Errore = True
        ElseIf Not IsDate(DataFattura.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)
            DataFattura.Focus()
            Errore = True
        ElseIf Not IsNumeric(Eurodepositi.Text) Then
            MsgBox(S_WrongAmount, MsgBoxStyle.OkOnly)
            Eurodepositi.Focus()
            Errore = True
        ElseIf Not IsNumeric(Europrelievi.Text) Then
            MsgBox(S_WrongAmount, MsgBoxStyle.OkOnly)
            Europrelievi.Focus()
            Errore = True
        ElseIf IsNt(C_traiva) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Errore = True
        ElseIf IsNt(tipoiva) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Errore = True
        ElseIf IsNt(C_Conto) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Errore = True
        ElseIf IsNt(C_Contatto) And C_traiva = 1 Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Errore = True
        ElseIf F_UsaContatto(C_Conto) And IsNt(C_Contatto) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Errore = True
        ElseIf IsNt(Eurodepositi.Text) And IsNt(Europrelievi.Text) And IsNt(ImportoDepositi.Text) And IsNt(ImportoPrelievi.Text) Then
            MsgBox(S_WrongAmount, MsgBoxStyle.OkOnly)
            Errore = True
        ElseIf IsNt(DescrizioneRiga.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DescrizioneRiga.Focus()
            Errore = True
        Else
            If IsNt(C_Conto) Or IsNt(C_Valuta) Then Exit Sub
            ' A null N_riga means a new line. Otherwise the existing row with that IDTransazione
            ' is updated, and a fresh row is added if none is found.
            If IsNt(N_riga) Then
                TblInput = "select * from  " & NomeTemp
                rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                rrcd1.AddNew()
            Else
                TblInput = "select * from  " & NomeTemp & " where IDTransazione=" & N_riga
                rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
            End If
            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd1.Fields("idsede").Value = Sede_Passaggio
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("idconto").Value = C_Conto
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
            ' The description keeps at most 60 characters, so a 75-character text is cut to its
            ' first 60.
            If Len(DescrizioneRiga.Text) < 61 Then
                rrcd1.Fields("Description").Value = DescrizioneRiga.Text
            Else
                rrcd1.Fields("Description").Value = Mid(DescrizioneRiga.Text, 1, 60)
            End If
            rrcd1.Fields("idpagamento").Value = C_Pagamento
            rrcd1.Fields("Ref_Nr").Value = Ref_Nr.Text
            rrcd1.Fields("DataReport").Value = Data_report.Text
            rrcd1.Fields("IdValuta").Value = C_Valuta
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd1.Fields("importoprelievi").Value = ImportoPrelievi.Text
            rrcd1.Fields("europrelievi").Value = Europrelievi.Text
            rrcd1.Fields("importodepositi").Value = ImportoDepositi.Text
            rrcd1.Fields("eurodepositi").Value = Eurodepositi.Text
            rrcd1.Fields("SezIva").Value = Sezionale_Iva
            rrcd1.Fields("tipoiva").Value = tipoiva
            rrcd1.Fields("NumeroFattura").Value = NrFattura.Text
            If Not IsNt(NumeroFattura.Text) Then rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            rrcd1.Fields("DataFattura").Value = DataFattura.Text
            rrcd1.Fields("TraIva").Value = C_traiva
            ' The contact is written only for treatment id 1, matching the validation above.
            If C_traiva = 1 Then
                rrcd1.Fields("idContatto").Value = C_Contatto
            End If
            If Not IsNt(Aliquota.Text) Then
                rrcd1.Fields("Aliquota").Value = Aliquota.Text
            End If
            If Not IsNt(Detrazione.Text) Then
                rrcd1.Fields("QuotaDeduzione").Value = FormatNumber(Detrazione.Text, 2)
            End If
            rrcd1.Fields("TassoCambio").Value = TassoCambio.Text
            ' When the account uses badges, the badge comes from the contact for treatment 1 and
            ' from C_Badge otherwise.
            If F_UsaBadge(rrcd1.Fields("idconto").Value) Then
                If C_traiva = 1 Then
                    rrcd1.Fields("Badge").Value = F_Badge(C_Contatto)
                Else
                    rrcd1.Fields("Badge").Value = F_Badge(C_Badge)
                End If
            End If
            rrcd1.Update()
            rrcd1.Close()
            ' Looks up the Tipo of the chosen treatment by its id. Tipo 2 to 9 reloads the VAT
            ' through CaricaIva, while every save recomputes the counterparts and the layout.
            C = CaricaValore("ivatrattamento", "Tipo", "IdAutoNumber", C_traiva)
            ' Errors in the refresh calls that follow are ignored.
            On Error Resume Next
            If C > 1 And C < 10 Then
                CaricaIva()
            End If
            CalcolaContropartite()
            Ridimensiona()
            Option12.Checked = True
            ' N_riga is cleared to 0, so the next save no longer targets the line just written.
            N_riga = 0

        End If
    End Sub

End Class

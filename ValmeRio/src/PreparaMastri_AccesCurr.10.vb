' Produces the currency bookkeeping variations report in Excel and builds the ledger query used by
' this form's currency statements. Button3_Click reads the period from the date boxes and drops
' the per-computer views whose names end in NomePc. It then lets MastriXLS.F_ExpStrAperturaCurr
' prepare the data, exports the ExpRiepVar view into the Mastri2018Curr workbook, adds nested
' subtotals and saves a dated copy. F_StrMastriXlsCurr returns a SELECT over the ledger table
' named by NomeContabilità, narrowed by shared filters: account range, project, branch,
' administrative branch and local-only flag. Both methods read and write shared variables such as
' cn, MyXl, sql and Stringa, which must be set up before they run.
#Region "Imports"

Imports ADODB
Imports ADOX

#End Region

''' <summary>
''' Form per scaricare le contabilità degli anni precedenti
''' </summary>
Partial Friend Class PreparaMastri_AccesCurr
    Inherits System.Windows.Forms.Form

#Region "Variabili a Livello di FORM"

#End Region

#Region "Controlli"

#End Region

#Region "Procedure Eventi Mouse"

    ''' <summary>
    ''' Stampe Contabilita
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ' Both dates are required; if either is blank the click ends before any view is dropped or
        ' Excel is touched.
        If IsNt(DataInizio0.Text) Or IsNt(DataFine.Text) Then Exit Sub
        'estraggo i valori dalle date
        '    DataInizio1 "Databse originale"
        '    DataInizio0 "Prepara nuovo Database"

        Call Carica_Date_Bilancio()

        'questa  è la Contabilità attuale Prendo il giorno di base
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Day(DataInizio0.Text))
        ' DateStart comes from DataInizio0, the new-database start, while F_StrMastriXlsCurr
        ' filters from DataInizio1, so the two can cover different periods.
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))

        verofalso = False ' copia errori di imports
        'elimino le viste esistenti 
        'qui non posso ricrearle perchè ExpRiepilogoDonatori usa queste

        On Error Resume Next

        ' NomePc is appended to each view name, so every computer has its own views; Resume Next
        ' lets a DROP fail silently when the view does not exist yet.
        sql = "Drop view EstraiAperture" & NomePc
        cn.Execute(sql)
        sql = "Drop view EstraiVariazioni" & NomePc
        cn.Execute(sql)

        ' The SELECT further down reads ExpRiepVar again, so the view has to exist once
        ' F_ExpStrAperturaCurr returns True.
        sql = "DROP View ExpRiepVar" & NomePc
        cn.Execute(sql)

        ' A False result ends the click here, before Excel is opened and without the view cleanup
        ' at the end.
        If Not MastriXLS.F_ExpStrAperturaCurr(DateStart, DateEnd) Then Exit Sub
        Call GestisciExcel.GetExcel(NomeFolderTemp & "\Mastri2018Curr.xlsx")
        MyXl.Application.Visible = True
        Call GestisciExcel.FocusSheet("Incr-Drecreases")
        'Scrive i giorni iniziale e finale
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Visible = False
        ' The title goes in A1 and the filter labels in rows 2 and 3, above the exported data,
        ' which starts at A5.
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio0.Text & " And " & DataFine.Text
        MyXl.Application.Cells(1, 1).Font.Bold = True

        ' Each label is written only when its filter is set, with the readable name looked up by
        ' CaricaValore in the matching table: project in B2, branch in C2, administrative branch
        ' in E2 and currency in A3.
        If Not IsNt(Id_Progetto) Then MyXl.Application.Cells(2, 2).Value = "Project  :" & _
                               CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)    'progetto
        If Not IsNt(Id_sede) Then MyXl.Application.Cells(2, 3).Value = "Branch  :" & _
                     CaricaValore("elencosedi", "città", "idsede", Id_sede)             'sede
        If Not IsNt(Id_SedeAmm) Then MyXl.Application.Cells(2, 5).Value = "Field  :" & _
                      CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)          'sede amministrativa
        If Not IsNt(Id_Valuta) Then MyXl.Application.Cells(3, 1).Value = "Curr.:" & _
               CaricaValore("Valute", "descrizione", "id", Id_Valuta)     'valuta
        ' Subtotal groups consecutive rows with equal values, so this sort order is what keeps
        ' each group together in the sheet.
        sql = "Select * from ExpRiepVar" & NomePc
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " category, Number, BudgetItem, Badge"

        'esporto rset e creo file excel

        On Error GoTo Err_

        ' From here an error jumps to Err_, which shows the message and resumes at the next
        ' statement, so a failure in the export or subtotals still leads on to the save and the
        ' view cleanup.
        MyXl.Application.Visible = True
        Call GestisciExcel.ExportRsetInXls("A5", sql)
        If Not IsNt(N_RigheRset) Then
            Stringa = "A4:L" & N_RigheRset + 4
            MyXl.Application.Visible = True
            MyXl.Application.Cells(2, 1).select()
            MyXl.Application.Range(Stringa).Select()
            Dim ColonneTotali() As Integer = {9, 10, 11, 12}
            ' The first call groups on the selection's second column; the second call uses
            ' Replace:=False, so it keeps those totals and adds an inner level on the fourth
            ' column. Both sum columns 9 to 12 and place totals below each group.
            MyXl.Application.Selection.Subtotal(GroupBy:=2, _
                Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=ColonneTotali, Replace:=False, PageBreaks:=False, _
                SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=4, _
                Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=ColonneTotali, Replace:=False, PageBreaks:=False, _
                SummaryBelowData:=True)
        End If
        MyXl.Application.Visible = False

        'salvo excel

        NomeFile = "VariazioniBilancio_" & Format(Day(DataFine.Text), "00") & Format(Month(DataFine.Text), "00") & Year(DataFine.Text)
        ' Day and month are padded to two digits, so day 5 and month 3 give
        ' VariazioniBilancio_0503 followed by the four-digit year.
        Call GestisciExcel.SalvaXls(NomeFile)
        Me.Cursor = Cursors.Default

        ' Only EstraiAperture and EstraiVariazioni are dropped after saving; ExpRiepVar stays
        ' until the next run drops it at the start.
        On Error Resume Next
        sql = "Drop view EstraiAperture" & NomePc
        cn.Execute(sql)
        sql = "Drop view EstraiVariazioni" & NomePc
        cn.Execute(sql)
        Exit Sub

Err_:

        ' Resume Next continues after the failing statement, so each error shows its own message
        ' box and the rest of the routine still runs.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' funzione che restituisce il record set che mi da i mastri
    ''' contabilità in Curre
    ''' </summary>
    Public Function F_StrMastriXlsCurr() As String
        ' A blank ledger name becomes Partitadoppia, and that value stays in the shared variable
        ' for later calls.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' P is the ledger table. The INNER JOINs to gruppicoge, valute and Conti drop ledger rows
        ' that have no matching group, currency or account, while the other joins only add
        ' columns. With Mastro_lungo 2 and Conto_lungo 3, Number is the first 6 characters of
        ' BudgetItem. Only rows with no contact (null or 0) between DataInizio1 and DataFine are
        ' kept.
        F_StrMastriXlsCurr = " SELECT  " _
                       & vbCrLf & " gruppicoge.Category" _
                       & vbCrLf & ",  gruppicoge.Gruppi " _
                       & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number" _
                       & vbCrLf & ",  gruppicoge.Sottogruppi" _
                       & vbCrLf & ",  gruppicoge.BudgetItem " _
            & vbCrLf & ",  gruppicoge.Dettagli " _
                 & vbCrLf & ",  P.DataTransazione " _
                      & vbCrLf & ",  P.DataFattura" _
                            & vbCrLf & ",  P.DataReport " _
                & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione" _
                                    & vbCrLf & ",  P.Description " _
            & vbCrLf & ",  P.Ref_Nr " _
                   & vbCrLf & ",  Valute.Descrizione " _
         & vbCrLf & ",  P.ImportoDepositi" _
                     & vbCrLf & ",  P.ImportoPrelievi" _
                             & vbCrLf & ",  P.dareBLoco" _
                      & vbCrLf & ",  P.AvereBLoco " _
            & vbCrLf & ",  (P.dareBLoco-P.AvereBLoco) As AmountEuro " _
         & vbCrLf & ",  P.IsoValuta" _
            & vbCrLf & ",  P.DareRendiconto" _
                  & vbCrLf & ",  P.AvereRendiconto " _
                      & vbCrLf & ",  progetti.TitoloBreve" _
            & vbCrLf & ",  F.Finanziatore" _
                                & vbCrLf & ",  Conti.ContoReport" _
            & vbCrLf & ",  Conti.NomeConto " _
                                & vbCrLf & ",  P.Badge " _
                        & vbCrLf & ",  C.Città " _
            & vbCrLf & ",  B.città as SedeAmministrativa" _
            & vbCrLf & ",  gruppicoge.idgruppi" _
            & vbCrLf & " FROM " _
            & vbCrLf & " gruppicoge " _
            & vbCrLf & " INNER JOIN " & NomeContabilità & " AS P " _
            & " ON  gruppicoge.IDGruppo = P.idgruppo " _
            & vbCrLf & " left JOIN progetti " _
            & " ON P.idprogettorendiconto = progetti.ID " _
            & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore " _
             & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede" _
            & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede" _
            & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede " _
            & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id " _
            & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto " _
            & vbCrLf & " LEFT JOIN IVATrattamento ON P.TraIva =IvaTrattamento.IdAutoNumber " _
                            & vbCrLf & " LEFT JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo" _
            & vbCrLf & " WHERE" _
            & vbCrLf & " (P.DataTransazione BETWEEN " _
            & StringaData(DataInizio1.Text) & vbCrLf & _
                                           " AND " & vbCrLf & StringaData(DataFine.Text) & ")" _
            & vbCrLf & " AND " _
                           & vbCrLf & " (P.idcontatto is null" _
      & vbCrLf & " or " _
   & vbCrLf & " P.idcontatto =0)"
        '        eventuali estremi del mastro
        If Not IsNt(VariabiliComuni.ContoInizio) Then
            ' A start without an end selects a single account, and a reversed range is swapped.
            ' For example, start 60 and end 40 become 40 to 60. These changes are written back to
            ' the shared variables, so later calls see them.
            If IsNt(VariabiliComuni.ContoFine) Then VariabiliComuni.ContoFine = VariabiliComuni.ContoInizio
            Stringa = VariabiliComuni.ContoInizio
            If VariabiliComuni.ContoInizio > VariabiliComuni.ContoFine Then
                VariabiliComuni.ContoInizio = VariabiliComuni.ContoFine
                VariabiliComuni.ContoFine = Stringa
            End If
            ' Single quotes in the codes are doubled so that a quote inside an account code does
            ' not end the SQL literal.
            F_StrMastriXlsCurr &= vbCrLf & " AND " _
            & vbCrLf & " (gruppicoge.BudgetItem BETWEEN '" _
            & Replace(VariabiliComuni.ContoInizio, "'", "''") & "'" _
            & vbCrLf & " AND '" _
            & Replace(VariabiliComuni.ContoFine, "'", "''") & "'" _
            & vbCrLf & " ) "
        End If
        'eventuali estremi del progetto su dove fanno la contabilità
        If Not IsNt(Id_Progetto) Then
            ' Project filtering uses the reporting project id (Idprogettorendiconto), the same
            ' column the progetti join uses.
            F_StrMastriXlsCurr &= vbCrLf & " AND " &
            vbCrLf & " (P.Idprogettorendiconto = " & _
             vbCrLf & Id_Progetto & vbCrLf & ") "
        End If
        'sede su dove fanno la contabilità
        If Not IsNt(Id_sede) Then
            ' A row passes when the branch is either its competence branch or its administrative
            ' branch.
            F_StrMastriXlsCurr &= vbCrLf & " AND" &
            vbCrLf & " (P.IdSedeCompetenza = " & _
             vbCrLf & Id_sede & vbCrLf & " OR " & _
             vbCrLf & " P.idsedeamm= " & Id_sede & vbCrLf & "   )"
        End If
        'settore
        If Not IsNt(Id_SedeAmm) Then
            ' This adds a further condition: when Id_sede is also set, both the branch test above
            ' and this administrative-branch test must hold.
            F_StrMastriXlsCurr &= vbCrLf & " AND" &
            vbCrLf & " (P.IdSedeamm = " & _
             vbCrLf & Id_SedeAmm & vbCrLf & ")"
        End If
        'se è solo loco
        If Escluso Then
            ' When Escluso is set, only rows flagged as local (loco = 1) are kept.
            F_StrMastriXlsCurr &= " AND (P.loco =1)"
        End If
    End Function

    Private Sub Command3_Click(sender As System.Object, e As System.EventArgs) Handles Command3.Click
        Me.Close()
    End Sub
    Private Sub TraduciFormPreparaMastri_AccesCurr()
        ' Resume Next lets the remaining captions be set even if one assignment fails.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Button1.Text = "All"
                Button2.Text = "Bookkeeping/Journal"
                Button3.Text = "Variations"
                Button4.Text = "Double entry - Branch"
                Command11.Text = "Debitors/Creditors"
                Command12.Text = "Sales Master Data"
                Command2.Text = "Print Balances"
                Command24.Text = "Accounts"
                Command27.Text = "Suppliers"
                Command30.Text = "Budget Lines"
                Command7.Text = "Print Balances by Deb/Creditor"
                Command8.Text = "Registries balances <> 0"
                Command9.Text = "Balances Accounts"
                Label1.Text = "From"
                Label10.Text = "Use field to identify Local recds"
                Label16.Text = "Order By Date"
                Label2.Text = "To"
                Label21.Text = "Prints - Bookkeeping in Currency"
                Label3.Text = "Only Opening Records"
                LblSoloLoco.Text = "Only Locally"
            Case "ES"
                Button1.Text = "Todos"
                Button2.Text = "Contabilidad"
                Button3.Text = "Variaciones"
                Button4.Text = "Doble entrada - Rama"
                Command11.Text = "Deu/Acreedore"
                Command12.Text = "Datos maestros de Ventas"
                Command2.Text = "Impresión de Saldos"
                Command24.Text = "Cuentas"
                Command27.Text = "Fornecedores"
                Command30.Text = "Líneas Presupuestarias"
                Command7.Text = "Imprimir Saldos de Deb/Acreedores"
                Command8.Text = "Registros saldos <> 0"
                Command9.Text = "Saldo Cuentos"
                Label1.Text = "Del"
                Label10.Text = "Utilice Rama Adm.para identificar RECD locales"
                Label16.Text = "Ordenar por fecha"
                Label2.Text = "A"
                Label21.Text = "Imprime Contabilidad"
                Label3.Text = "Sólo Opening Registros"
                LblSoloLoco.Text = "Sólo Localmente"
            Case "PO"
                Button1.Text = "Todo"
                Button2.Text = "Contab."
                Button3.Text = "Variações"
                Button4.Text = "Contabilidad Filial"
                Command11.Text = "Cre/Devedores"
                Command12.Text = "Despesas de dados mestre"
                Command2.Text = "Saldos - impressão"
                Command24.Text = "Mestres"
                Command27.Text = "Proveedores"
                Command30.Text = "Contas"
                Command7.Text = "Impressão Saldos de Cre/Devedoreses"
                Command8.Text = "Registos saldos <> 0"
                Command9.Text = "Saldos Conto"
                Label1.Text = "De"
                Label10.Text = "Utilize Ramo adm. para identificar recds Locais"
                Label16.Text = "Ordenar por fecha"
                Label2.Text = "A"
                Label21.Text = "Impressões Contos"
                Label3.Text = "Só contas Abertura"
                LblSoloLoco.Text = "Só Local"
            Case "FR"
                Button1.Text = "Tous"
                Button2.Text = "Tenue de livres/journal"
                Button3.Text = "Variations"
                Button4.Text = "Branche - Contabilité"
                Command11.Text = "Déb/Créanciers"
                Command12.Text = "SaMaster Data"
                Command2.Text = "Imprimir soldes"
                Command24.Text = "Maîtres"
                Command27.Text = "Fournisseurs"
                Command30.Text = "Comptes"
                Command7.Text = "Iimpression Soldes Déb/Créanciers"
                Command8.Text = "Soldes Registres <> 0"
                Command9.Text = "Soldes Comptes"
                Label1.Text = "De"
                Label10.Text = "Utilisez Branche Adm. pour identifier RECD locaux"
                Label16.Text = "Commander par date"
                Label2.Text = "Un"
                Label21.Text = "Imprime Cartes Comptables"
                Label3.Text = "Seule Comptes ouverture"
                LblSoloLoco.Text = "Seule Locales"
            ' Any other language code, including a blank one, gets the Italian captions.
            Case Else
                Button1.Text = "Tutto / All"
                Button2.Text = "Contabilità / Journal"
                Button3.Text = "Variazioni"
                Button4.Text = "PartitaDoppia Sede"
                Command11.Text = "Anagrafiche"
                Command12.Text = "Saldi Anagrafiche"
                Command2.Text = "Stampa saldi"
                Command24.Text = "Mastri"
                Command27.Text = "Fornitori ...."
                Command30.Text = "Conti"
                Command7.Text = "Stampa saldi Fornitori..."
                Command8.Text = "Saldi Anagrafiche <> 0"
                Command9.Text = "Saldi Mastri"
                Label1.Text = "Dal"
                Label10.Text = "Usa il Field per Solo Loco"
                Label16.Text = "Order By Date"
                Label2.Text = "Al"
                Label21.Text = "Stampe Schede Contabili in Valuta"
                Label3.Text = "Solo Bilancio Apertura"
                LblSoloLoco.Text = "Solo Loco"
        End Select
    End Sub
#End Region

End Class

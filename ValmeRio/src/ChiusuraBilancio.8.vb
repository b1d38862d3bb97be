' Keeps a per-account balance summary for an accounting period and sets the form's captions in the
' client language. Memori_Bilancio asks for confirmation, then moves each row of
' BilancioRiassuntoDettagliato one step back through its current, 1, 2 and 3 history columns and
' zeroes the current columns. It then adds back the double-entry movements from partitadoppia
' between the form's period start and closing dates, grouped per account, contact, currency,
' group, sites and project. It works through the shared connection cn, the recordsets rrcd0 and
' rrcd1 and progress counters held outside this file, and finishes by calling Aggiorna_idAreaB.
' TraduciFormChiusuraBilancio only changes control texts.
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Friend Class ChiusuraBilancio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects DataInizioPeriodo and DataDefinitiva to hold dates that CDate, Year, Month and Day
    ''' can read. The history shift runs before the movements are read, so a second run in the same
    ''' period pushes history back again.
    ''' </summary>
    Private Sub Memori_Bilancio()

        Dim x As Boolean = True

        ' Prompt texts in five languages are set just before S_Ask() is called. Answering No
        ' returns before any table is changed.
        ITA = "Memorizzo il bilancio ?"
        ENG = "Should I save new values with old Balance sheets ?"
        ESP = "Debo guardar balance?"
        POR = "Devo salvar Balanço ?"
        FRA = "Dois-je sauvegarder Bilan ?"

        If MsgBox(S_Ask(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

        ProgressBar1.Visible = True

        ' The shift must run oldest column first (3←2, then 2←1, then 1←current, then current=0).
        ' In any other order a value would be overwritten before it is copied, and one year of
        ' history would be lost.
        sql = "update BilancioRiassuntoDettagliato"
        sql &= vbCrLf & " set "
        sql &= vbCrLf & " parzialeeuroConto3 = parzialeeuroConto2"
        EseguiSqlComm(sql)

        sql = "update BilancioRiassuntoDettagliato"
        sql &= vbCrLf & " set "
        sql &= vbCrLf & " parzialeeuroConto2 = parzialeeuroConto1"
        EseguiSqlComm(sql)

        sql = "update BilancioRiassuntoDettagliato"
        sql &= vbCrLf & " set "
        sql &= vbCrLf & " parzialeeuroConto1 = parzialeeuroConto"
        EseguiSqlComm(sql)

        sql = "update BilancioRiassuntoDettagliato"
        sql &= vbCrLf & " set "
        sql &= vbCrLf & " parzialeeuroConto = 0"
        EseguiSqlComm(sql)

        ' Same four-step shift for the currency-amount columns, kept apart from the euro columns
        ' above.
        sql = "update BilancioRiassuntoDettagliato"
        sql &= vbCrLf & " set "
        sql &= vbCrLf & " ParzialeConto3 = ParzialeConto2"
        EseguiSqlComm(sql)

        sql = "update BilancioRiassuntoDettagliato"
        sql &= vbCrLf & " set "
        sql &= vbCrLf & " ParzialeConto2 = ParzialeConto1"
        EseguiSqlComm(sql)

        sql = "update BilancioRiassuntoDettagliato"
        sql &= vbCrLf & " set "
        sql &= vbCrLf & " ParzialeConto1 = ParzialeConto"
        EseguiSqlComm(sql)

        sql = "update BilancioRiassuntoDettagliato"
        sql &= vbCrLf & " set "
        sql &= vbCrLf & " ParzialeConto = 0"
        EseguiSqlComm(sql)

        ' Net movement per key is deposits minus withdrawals, both in the account currency
        ' (Valuta) and in euro (Euro). The GROUP BY lists the same seven keys as the SELECT, in a
        ' different order.
        sql = "SELECT "
        sql &= vbCrLf & " IDConto,"
        sql &= vbCrLf & " IDContatto, "
        sql &= vbCrLf & " IdValuta, "
        sql &= vbCrLf & " idgruppo, "
        sql &= vbCrLf & " Idsedecompetenza, "
        sql &= vbCrLf & " IdsedeAmm, "
        sql &= vbCrLf & " idprogettorendiconto, "
        sql &= vbCrLf & " SUM(ImportoDepositi - ImportoPrelievi) AS Valuta, "
        sql &= vbCrLf & " SUM(EuroDepositi - EuroPrelievi)  As Euro"
        sql &= vbCrLf & " From partitadoppia"
        sql &= vbCrLf & " WHERE     "

        ' DateSerial carries day overflow into the next month or year, so 31 Dec 2023 gives 1 Jan
        ' 2024 here.
        DataComodo = DateSerial(Year(DataDefinitiva.Text), Month(DataDefinitiva.Text), Day(DataDefinitiva.Text) + 1)

        sql &= vbCrLf & " ("
        sql &= vbCrLf & " DataTransazione between " & StringaData(CDate(DataInizioPeriodo.Text))
        sql &= vbCrLf & " and " & StringaData(CDate(DataDefinitiva.Text))
        sql &= vbCrLf & ") "
        sql &= vbCrLf & " AND "
        ' Rows with exactly this description are left out, so postings that close the period are
        ' not summed into its balance.
        sql &= vbCrLf & " (NOT (Description = N'Chiusura periodo contabile'))"
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " IDConto, "
        sql &= vbCrLf & " IDContatto, "
        sql &= vbCrLf & " IdValuta, "
        sql &= vbCrLf & " IdsedeAmm, "
        sql &= vbCrLf & " Idsedecompetenza, "
        sql &= vbCrLf & " idprogettorendiconto, "
        sql &= vbCrLf & " idgruppo"


        ' A keyset cursor is opened so that RecordCount below returns the real row count.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        On Error GoTo errorHandler

        ' With no movements the method ends here. The history shift has already run, so the
        ' current columns stay at zero and Aggiorna_idAreaB is not called.
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If

        rrcd0.MoveLast()

        Passo_attuale = 0
        Passi = 0

        ' Progress per row is the bar's Maximum divided by the row count. For example, Maximum 100
        ' with 50 rows adds 2 for each row.
        Passi = ProgressBar1.Maximum / rrcd0.RecordCount

        rrcd0.MoveFirst()

        Do While Not rrcd0.EOF

            ' Rows with no account are skipped through the PROSSIMO label. They still advance the
            ' cursor but not the progress bar.
            If IsNt(rrcd0("idconto").Value) Then GoTo PROSSIMO


            '   Attenzione ho cambiato Considerando IdsedeAmm invece di IdsedeCompetenza

            TblOutput = "select * from BilancioRiassuntoDettagliato "
            ' Finds the summary row for this group. Null currency, group or project are matched
            ' with IS NULL, because "= NULL" would match nothing.
            TblOutput = TblOutput & " where idconto = " & rrcd0("idconto").Value
            TblOutput = TblOutput & " and  idValuta " & IIf(IsDBNull(rrcd0("IdValuta").Value), "is null", "= " & rrcd0("IdValuta").Value)
            TblOutput = TblOutput & " and  IdGruppoCoge " & IIf(IsDBNull(rrcd0("IdGruppo").Value), "is null", "= " & rrcd0("IdGruppo").Value)
            TblOutput = TblOutput & " and  idprogettorendiconto " & IIf(IsDBNull(rrcd0("idprogettorendiconto").Value), "is null", "= " & rrcd0("idprogettorendiconto").Value)
            '   Aggiunto
            If Not IsNt(rrcd0("IdSedeCompetenza").Value) Then
                ' Missing sites are matched as site 1 and a missing contact as 0. These are the
                ' same defaults written when a new row is created, so later runs find that row
                ' again.
                TblOutput = TblOutput & " and  idsedecompetenza = " & rrcd0("IdSedeCompetenza").Value
            Else
                TblOutput = TblOutput & " and  idsedecompetenza = 1"
            End If
            If Not IsNt(rrcd0("IdSedeAmm").Value) Then
                TblOutput = TblOutput & " and  idsedeamm = " & rrcd0("IdSedeAmm").Value
            Else
                TblOutput = TblOutput & " and  idsedeamm = 1"
            End If
            If Not IsNt(rrcd0("idContatto").Value) Then
                TblOutput = TblOutput & " and  idContatto = " & rrcd0("idContatto").Value
            Else
                TblOutput = TblOutput & " and  idContatto = 0"
            End If

            ' rrcd1 is opened and closed for every group, so it is free again at the start of the
            ' next pass.
            rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Select Case rrcd1.EOF

                Case False
                    rrcd1.MoveFirst()

                Case True

                    ' No summary row matches, so a new one is built from the group's keys with the
                    ' same site and contact defaults as in the lookup above.
                    rrcd1.AddNew()

                    rrcd1("idconto").Value = rrcd0("idconto").Value
                    rrcd1("IdValuta").Value = rrcd0("IdValuta").Value
                    rrcd1("idprogettorendiconto").Value = rrcd0("idprogettorendiconto").Value

                    rrcd1("IdSedeCompetenza").Value = IIf(IsNt(rrcd0("IdSedeCompetenza").Value), 1, rrcd0("IdSedeCompetenza").Value)
                    rrcd1("IdSedeAmm").Value = IIf(IsNt(rrcd0("IdSedeAmm").Value), 1, rrcd0("IdSedeAmm").Value)

                    If Not IsNt(rrcd0("idContatto").Value) Then
                        rrcd1("idContatto").Value = rrcd0("idContatto").Value
                    Else
                        rrcd1("idContatto").Value = 0
                    End If

                    rrcd1("idconto").Value = rrcd0("idconto").Value
                    If Not IsNt(rrcd0("idContatto").Value) Then rrcd1("idContatto").Value = rrcd0("idContatto").Value
                    rrcd1("IdGruppoCoge").Value = rrcd0("IdGruppo").Value
            End Select

            ' The amounts are added, not assigned. Existing rows were zeroed by the shift, so they
            ' end up as the sum of every group that maps onto them. For example, a group with a
            ' null IdSedeAmm and one with IdSedeAmm 1 both land on the same row.
            rrcd1("ParzialeConto").Value = rrcd1("ParzialeConto").Value + rrcd0("Valuta").Value
            rrcd1("parzialeeuroConto").Value = rrcd1("parzialeeuroConto").Value + rrcd0("Euro").Value

            ' Cn_rcd1Update is given the recordset to save. Only after that is rrcd1 closed.
            Cn_rcd1Update(rrcd1)

            rrcd1.Close()

            ' The step is added only while the total stays below Maximum, so ProgressBar1.Value
            ' never goes past the bar's range.
            If Passo_attuale + Passi < ProgressBar1.Maximum Then
                Passo_attuale = Passo_attuale + Passi
            End If

            ProgressBar1.Value = CInt(Passo_attuale)
PROSSIMO:
            rrcd0.MoveNext()


        Loop

        rrcd0.Close()

        Aggiorna_idAreaB()

        Exit Sub

' The error text is shown and Resume Next continues with the statement after the one that failed,
' so a single bad group does not stop the loop.
errorHandler:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Chooses the captions by Id_LinguaClient. "EN", "ES", "PO" and "FR" have their own texts, and
    ''' every other value, including an empty one, gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormChiusuraBilancio()

        ' On Error Resume Next lets the remaining captions still be set if one assignment fails.
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"
                _SSTab1_TabPage0.Text = "Compute"
                _SSTab1_TabPage1.Text = "Prints"
                Button1.Text = "Sitgen"
                Button14.Text = "Final Result Processing"
                Button15.Text = "Processing closure"
                Button16.Text = "Enter Result for the year"
                Button17.Text = "Enter in Bookkeeping"
                Button24.Text = "Sitgen Closures"
                Command11.Text = "Closure to be registered"
                Command12.Text = "Closure by Prog."
                Command14.Text = "Closing projects"
                Command15.Text = "Opening Records"
                Command16.Text = "Opening Records"
                Command17.Text = "Final Result"
                Command18.Text = "Fin.Statement Opening Value by Prog."
                Command2.Text = "Closure by Prog."
                Command3.Text = "Closure to be registered"
                Frame2.Text = "Prints by Ledgers"
                Frame4.Text = "Grouped prints Budget Item"
                Label1.Text = "Period Start Date"
                Label2.Text = "Period Closing Date"
                Label21.Text = "Closing accounting period"


            Case "ES"

                _SSTab1_TabPage0.Text = "Procesa"
                _SSTab1_TabPage1.Text = "Imprime"

                Button1.Text = "Sitgen"
                Button14.Text = "Ejercicio Procesamiento Resultado"
                Button15.Text = "Procesamiento Cierre"
                Button16.Text = "Ingrese Resultado del ejercicio"
                Button17.Text = "Entrar"
                Button24.Text = "Sitgen"
                Command11.Text = "Balance de Cierre a registrar"
                Command12.Text = "Balance de Cierre por Proyecto"
                Command14.Text = "Cierre de los proyectos"
                Command15.Text = "Balance de Apertura a Registrar"
                Command16.Text = "Balance de Apertura a Registrar"
                Command17.Text = "Resultado Final"
                Command18.Text = "Balance de Apertura Totales por Proyecto"
                Command2.Text = "Balance de Cierre por Proyecto"
                Command3.Text = "Balance de Cierre a registrar"
                Frame2.Text = "Imprime Cuenta agrupados"
                Frame4.Text = "Impresiones agrupadas Partida presupuestaria"
                Label1.Text = "Fecha de Inicio"
                Label2.Text = "Fecha de Cierre"
                Label21.Text = "Cierre del período contable"

            Case "PO"
                _SSTab1_TabPage0.Text = "Processa"
                _SSTab1_TabPage1.Text = "Impressões"
                Button1.Text = "Sitgen"
                Button14.Text = "Processamento Resultado Exercício"
                Button15.Text = "Encerramento Processing"
                Button16.Text = "Ingresar de resultado para o ano"
                Button17.Text = "Entrar contabilidade"
                Button24.Text = "Sitgen Closures"
                Command11.Text = "Encerramento Balanço do Registo"
                Command12.Text = "Encerramento Balanço para Prog."
                Command14.Text = "Projetos de fechamento"
                Command15.Text = "Abrindo Balanço"
                Command16.Text = "Abrindo Balanço"
                Command17.Text = "Resultado do Exercício"
                Command18.Text = "Abrindo Balanço para Prog."
                Command2.Text = "Encerramento Balanço para Prog."
                Command3.Text = "Encerramento Balanço do Registo"
                Frame2.Text = "Impressões contos agrupados"
                Frame4.Text = "Impressões agrupadas Item de orçamento"
                Label1.Text = "Data de início"
                Label2.Text = "Data Fechando período"
                Label21.Text = "Encerramento do período contabilístico"



            Case "FR"

                _SSTab1_TabPage0.Text = "Élaborer"
                _SSTab1_TabPage1.Text = "Affiches"

                Button1.Text = "Sitgen"
                Button14.Text = "Élaborer Résultat de l'exercice"
                Button15.Text = "Élaborer de fermeture"
                Button16.Text = "Résultat record pour l'année"
                Button17.Text = "Comptabilisés"
                Button24.Text = "Sitgen"
                Command11.Text = "Balances fermeture du registre"
                Command12.Text = "Clôture Balances pour Prog."
                Command14.Text = "Les projets de fermeture"
                Command15.Text = "Déclarations d'ouverture de registre"
                Command16.Text = "Déclarations d'ouverture de registre"
                Command17.Text = "Résultat de l'exercice"
                Command18.Text = "Ouverture Balances total pour Prog."
                Command2.Text = "Clôture Balances pour Prog."
                Command3.Text = "Balances fermeture du registre"
                Frame2.Text = "Imprime Comptes groupés"
                Frame4.Text = "Tirages groupés Poste budgétaire"
                Label1.Text = "Date et heure de départ"
                Label2.Text = "Date Fermeture période"
                Label21.Text = "Clôture de la période comptable"

            ' Italian is the fallback for any language code not matched above.
            Case Else

                _SSTab1_TabPage0.Text = "Elaborazioni"
                _SSTab1_TabPage1.Text = "Stampe"

                Button1.Text = "Sitgen"
                Button14.Text = "Elaborazione Risultato Esercizio"
                Button15.Text = "Elaborazione chiusura"
                Button16.Text = "Registra Risultato esercizio"
                Button17.Text = "Contabilizza"
                Button24.Text = "Sitgen Conti Chiusure"
                Command11.Text = "Bilancio di Chiusura da Registrare"
                Command12.Text = "Bilancio di Chiusura per Prog."
                Command14.Text = "Chiusura progetti"
                Command15.Text = "Bilancio di Apertura da Registrare"
                Command16.Text = "Bilancio di Apertura da Registrare"
                Command17.Text = "Risultato di Esercizio"
                Command18.Text = "Bilancio di Apertura Totali per Prog."
                Command2.Text = "Bilancio di Chiusura per Prog."
                Command3.Text = "Bilancio di Chiusura da Registrare"
                Frame2.Text = "Stampe raggr. Mastro-Conto-S/Conto"
                Frame4.Text = "Stampe raggr. Budget Item"
                Label1.Text = "Data Inizio periodo"
                Label2.Text = "Data chiusura  periodo"
                Label21.Text = "Chiusura del periodo contabile"

        End Select

    End Sub
End Class

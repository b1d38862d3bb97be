' Builds two Excel reports from the TmpBilancioRiassunto table over the ADODB connection cn,
' writing cell by cell into the MyXl workbook. Both routines first copy the company details from
' datiazienda into A1:A5. Each then walks a sorted recordset, moving the module-level row counter
' Riga down as it writes. Crea_Excel_Bilancio_BI lays out accounts under nested section headings
' and ends with PiedeBilancio. Crea_Excel_TrasferimentiAiProgetti sets each project's sent amount
' against the funds it received, using Excel formulas for the totals. An ADODB Recordset cannot be
' reopened while it is still open, so rrcd0, rrcd1 and rrcd2 must be closed between uses.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.Office.Interop
Imports ADODB
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Module Per_excel_BilancioBi
    ''' <summary>
    ''' Column loop counter shared by both routines; it only runs over a few field or column
    ''' indexes, so a Short is enough.
    ''' </summary>
    Dim N As Short
    Dim Passi As Decimal
    Dim Passo_attuale As Decimal
    Dim MemoryConto As String
    Dim memoryQuadro As String
    Dim memoryGruppo As String
    Dim memoryMastro As String
    Dim RigaProventi As Double
    Dim RigaAttivo As Double
    Dim RigaPassivo As Double
    Dim RigaOneri As Double
    ''' <summary>
    ''' These record the sheet rows where the current quadro, mastro and account-type sections
    ''' begin. They are reset at every break in Crea_Excel_Bilancio_BI and live at module level, so
    ''' they keep their values between calls.
    ''' </summary>
    Dim RigaInizioMastro As Integer
    Dim RigaInizioQuadro As Integer
    Dim RigaInizioConto As Integer
    ''' <summary>
    ''' Each result row is placed in the sheet by three break keys: Natura (the quadro), the mastro
    ''' description (Gruppi) and the account type (Sottogruppi). The dates are only passed on to
    ''' IntestazioneQuadro and PiedeBilancio.
    ''' </summary>
    Public Sub Crea_Excel_Bilancio_BI(ByRef DataInizio As Date, ByRef DataFine As Date)

        Dim ControlloRottura As String = ""
        Dim Controllogruppo As String
        Dim ControlloQuadro As String = ""

        Controllogruppo = ""

        ' Excel stays visible while the sheet is filled and is hidden again at the end.
        MyXl.Application.Visible = True


        TblInput = "select * from datiazienda"

        ' Only the first datiazienda row is read. The fiscal code and VAT lines are written only
        ' when the IsNt check on them fails, so rows 4 and 5 can stay empty.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = False Then


            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If


        End If
        rrcd0.Close()


        ' Column order matters, because the loop below reads fields by index: 0 IDMacro, 1 Natura,
        ' 2 idgruppi, 3 Conto, 4 budgetitem, 5 Gruppi, 6 Sottogruppi, 7 Dettagli, 8 the summed
        ' ParzialeEuroConto.
        TblInput = " SELECT"
        TblInput += " OrdineBilancio.IDMacro, "
        TblInput += " OrdineBilancio.Natura, "
        TblInput += " conti.idgruppi, "
        TblInput += " GruppiCogeRiclCee.Conto, "
        TblInput += " conti.idchiave as budgetitem, "
        TblInput += " bilanciomastri.descrizione as Gruppi, "
        TblInput += " tipi_di_conto.TipoConto as Sottogruppi, "
        TblInput += " conti.NomeConto as Dettagli, "
        TblInput += " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
        TblInput += " FROM "
        TblInput += " TmpBilancioRiassunto "
        TblInput += " INNER JOIN ((OrdineBilancio "
        TblInput += " INNER JOIN conti "
        TblInput += " ON OrdineBilancio.IDMacroContiCoge = conti.IdMastro "
        TblInput += " left JOIN tipi_di_conto "
        TblInput += " ON  tipi_di_conto.IDTipoConto = conti.IDTipoConto) "
        TblInput += " left JOIN bilanciomastri "
        TblInput += " ON  tipi_di_conto.IdMastro = bilanciomastri.IDTipoConto "
        TblInput += " left JOIN GruppiCogeRiclCee "
        TblInput += " ON (conti.idgruppi = GruppiCogeRiclCee.IdCodice) "
        TblInput += " AND (OrdineBilancio.IDMacro = GruppiCogeRiclCee.IDMacro)) "
        TblInput += " ON TmpBilancioRiassunto.IDConto = conti.IdConto"
        TblInput += " group BY "
        TblInput += " OrdineBilancio.IDMacro, "
        TblInput += " OrdineBilancio.Natura, "
        TblInput += " conti.idgruppi, "
        TblInput += " GruppiCogeRiclCee.Conto, "
        TblInput += " conti.idchiave, "
        TblInput += " bilanciomastri.descrizione, "
        TblInput += " tipi_di_conto.TipoConto, "
        TblInput += " conti.NomeConto "
        ' Sorting by IDMacro, Natura, mastro description and then account type keeps equal keys
        ' next to each other. That lets the single pass below detect each break just by comparing
        ' against the previous row.
        TblInput += " ORDER BY "
        TblInput += " OrdineBilancio.IDMacro, "
        TblInput += " OrdineBilancio.Natura, "
        TblInput += " bilanciomastri.descrizione, "
        TblInput += " tipi_di_conto.TipoConto, "
        TblInput += " conti.idchiave , "
        TblInput += " conti.idgruppi, "
        TblInput += " GruppiCogeRiclCee.Conto, "
        TblInput += " ParzialeEuroConto desc "

        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Detail writing starts below the company block in rows 1 to 5.
        Riga = 6
        If rrcd1.EOF = False Then
            ControlloRottura = ""
            Controllogruppo = ""
            ControlloQuadro = ""
            RigaInizioQuadro = 0
            Do Until rrcd1.EOF = True

                With rrcd1

                    ' The quadro break is checked on Fields(1), which is Natura. ControlloQuadro
                    ' starts as "", so the first record always opens a quadro, mastro and account
                    ' heading together.
                    If Not (ControlloQuadro = rrcd1.Fields(1).Value) Or IsNt(ControlloQuadro) Then
                        IntestazioneQuadro(DataInizio, DataFine)
                        'riparto subito dal mastro che piu' mi interessa
                        ControlloQuadro = rrcd1.Fields(1).Value

                        ' Both keys are set to a blank before the mastro and account headings are
                        ' written. The keys are then refreshed from the current record, so the
                        ' group and account checks below find no difference for this record.
                        Controllogruppo = " "
                        ControlloRottura = " "

                        IntestazioneMastro()

                        Controllogruppo = rrcd1.Fields("gruppi").Value

                        IntestazioneConto()

                        ControlloRottura = rrcd1.Fields("sottogruppi").Value

                        ' After a quadro heading, all three section-start rows point at the same
                        ' row.
                        RigaInizioMastro = Riga
                        RigaInizioConto = Riga
                        RigaInizioQuadro = Riga

                    End If
                    ' A mastro change inside the same quadro writes a new mastro and account
                    ' heading. Riga then moves down once more, leaving a spacer row before the
                    ' start markers are set.
                    If Not (Controllogruppo = rrcd1.Fields("gruppi").Value) And Not IsNt(Controllogruppo) Then

                        If Not IsNt(ControlloRottura) Then

                            IntestazioneMastro()

                            ControlloRottura = " "

                            IntestazioneConto()

                            Controllogruppo = rrcd1.Fields("gruppi").Value

                            ControlloRottura = rrcd1.Fields("sottogruppi").Value

                            RigaInizioMastro = Riga
                            RigaInizioConto = Riga
                        End If
                        ' These keys are refreshed even when the heading block above was skipped,
                        ' so the account-type check that follows does not fire a second time for
                        ' this record.
                        ControlloRottura = rrcd1.Fields("sottogruppi").Value


                        Controllogruppo = rrcd1.Fields("gruppi").Value


                        Riga = Riga + 1
                        RigaInizioMastro = Riga
                        RigaInizioConto = Riga
                    End If

                    ' An account-type change within the same mastro only writes a new account
                    ' heading.
                    If Not (ControlloRottura = rrcd1.Fields("sottogruppi").Value) And Not IsNt(ControlloRottura) Then

                        IntestazioneConto()
                        ControlloRottura = rrcd1.Fields("sottogruppi").Value
                        RigaInizioConto = Riga

                    End If
                    ' Each record takes one new row. Field 7 (Dettagli) goes to column B and field
                    ' 8 (the amount) to column C, because the column is N minus 5.
                    Riga = Riga + 1
                    ' For IDMacro 2 and 4 the amount is written and then overwritten with its
                    ' opposite sign. For example, a summed ParzialeEuroConto of -150 appears as
                    ' 150 in column C.
                    If rrcd1.Fields("IdMacro").Value = 2 Or rrcd1.Fields("IdMacro").Value = 4 Then
                        For N = 7 To rrcd1.Fields.Count - 1
                            MyXl.Application.Cells(Riga, N - 5).Value = rrcd1.Fields(N).Value
                            If N = rrcd1.Fields.Count - 1 Then
                                MyXl.Application.Cells(Riga, N - 5).Value = rrcd1.Fields(N).Value * (-1)
                            End If
                        Next N
                    Else
                        For N = 7 To rrcd1.Fields.Count - 1
                            MyXl.Application.Cells(Riga, N - 5).Value = rrcd1.Fields(N).Value
                        Next N
                    End If
                End With
                rrcd1.MoveNext()

            Loop

            ' The footer is written only when the query returned rows.
            PiedeBilancio(DataInizio, DataFine)
        End If

        Close_rrcd()

        MyXl.Application.Visible = False

    End Sub
    ''' <summary>
    ''' Each project that has rows on the F_ContoInvii account gets one line, followed by its
    ''' received transfers and a balance row. A grand-total row closes the sheet. Setting Riga to 0
    ''' has no effect, because it is set to 6 before any writing.
    ''' </summary>
    Public Sub Crea_Excel_TrasferimentiAiProgetti(ByRef DataInizio As Date, ByRef DataFine As Date)

        Dim ControlloRottura As String = ""
        Dim ControlloProgetto As String
        Dim ControlloQuadro As String = ""
        Dim RigaInizio As Integer
        Dim Colonna As Integer

        ControlloProgetto = ""

        Riga = 0

        MyXl.Application.Visible = True


        TblInput = "select * from datiazienda"

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = False Then


            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If


        End If
        rrcd0.Close()

        sql = " SELECT"
        sql += vbCrLf & " progetti.Id, "
        sql += vbCrLf & " progetti.titolobreve as Dettagli, "
        sql += vbCrLf & " TmpBilancioRiassunto.Nomeconto, "
        sql += vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " progetti "
        sql += vbCrLf & " left JOIN  TmpBilancioRiassunto"
        sql += vbCrLf & " ON TmpBilancioRiassunto.idprogettorendiconto = progetti.Id "
        sql += vbCrLf & " where "
        ' The WHERE condition is on the joined table, so only projects that have rows for the
        ' F_ContoInvii account are returned.
        sql += vbCrLf & "  TmpBilancioRiassunto.idconto=" & F_ContoInvii()
        sql += vbCrLf & " group BY "
        sql += vbCrLf & " progetti.Id, "
        sql += vbCrLf & " TmpBilancioRiassunto.nomeconto, "
        sql += vbCrLf & " progetti.titolobreve "
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " progetti.titolobreve, "
        sql += vbCrLf & " ParzialeEuroConto desc "

        Riga = 6

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = False Then
            ControlloProgetto = " "
            ControlloRottura = " "
            ControlloQuadro = " "
            Do Until rrcd1.EOF = True

                ' Riga moves down twice for each project, leaving a blank line. Starting from 6,
                ' the first project lands on row 8.
                Riga = Riga + 1
                With rrcd1

                    Riga = Riga + 1
                    RigaInizio = Riga
                    ' Title (field 1) goes to column B and Nomeconto (field 2) to column C. The
                    ' sent amount goes to column D with its sign flipped.
                    For N = 1 To 2
                        MyXl.Application.Cells(Riga, N + 1).Value = rrcd1.Fields(N).Value
                    Next N
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields(3).Value * (-1)

                    ' The transfers received by this project are summed for each nomeconto on the
                    ' F_ContoTransfers account. Each one gets its own row, starting on the
                    ' project's own row, with a label in F and the amount in G.
                    sql = " SELECT"
                    sql += vbCrLf & " TmpBilancioRiassunto.nomeconto as Nomeconto, "
                    sql += vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
                    sql += vbCrLf & " FROM "
                    sql += vbCrLf & " TmpBilancioRiassunto "
                    sql += vbCrLf & " where "
                    sql += vbCrLf & " (idprogettorendiconto = " & rrcd1.Fields("Id").Value
                    sql += vbCrLf & " and "
                    sql += vbCrLf & "  TmpBilancioRiassunto.idconto=" & F_ContoTransfers()
                    sql += vbCrLf & "  )"
                    sql += vbCrLf & " group BY "
                    sql += vbCrLf & " TmpBilancioRiassunto.nomeconto "
                    sql += vbCrLf & " ORDER BY "
                    sql += vbCrLf & " ParzialeEuroConto desc "

                    rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd2.EOF = False Then
                        Do Until rrcd2.EOF = True

                            MyXl.Application.Cells(Riga, 6).Value = "Fondi ricevuti in loco " & rrcd2.Fields(0).Value
                            MyXl.Application.Cells(Riga, 7).Value = rrcd2.Fields(1).Value

                            Riga = Riga + 1
                            rrcd2.MoveNext()
                        Loop

                        Stringa = "=sum(G" & RigaInizio & ":G" & Riga & ") "

                        MyXl.Application.Cells(Riga, 8).Value = Stringa

                        MyXl.Application.Cells(Riga, 2).Value = "Totale  " & rrcd1.Fields("dettagli").Value

                        Stringa = "=D" & RigaInizio & "-H" & Riga & " "
                        MyXl.Application.Cells(Riga, 9).Value = Stringa
                        ' Only this total row is bolded, across columns A to I. Projects with no
                        ' transfers get no total row, so the next project starts just two rows
                        ' lower.
                        For Colonna = 1 To 9
                            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                        Next Colonna
                    End If


                    RigaInizio = Riga
                    ' The inner recordset is closed on every pass, so it can be reopened for the
                    ' next project.
                    rrcd2.Close()

                End With
                rrcd1.MoveNext()

            Loop

            ' The grand total sits two rows below the last written row. For example, if Riga is 10
            ' it moves to 12, and each sum covers rows 6 to 11.
            Riga = Riga + 2

            ' Project amounts exist only in D, transfer amounts only in G, and per-project totals
            ' only in H and I. Summing each column from row 6 down therefore counts each figure
            ' once.
            Stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  "

            Stringa = "=sum(G6:G" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 7).Value = Stringa
            Stringa = "=sum(H6:H" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 8).Value = Stringa

            Stringa = "=sum(I6:I" & Riga - 1 & ") "

            MyXl.Application.Cells(Riga, 9).Value = Stringa

            For Colonna = 1 To 9
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            Next Colonna
            rrcd1.Close()
        End If
        ' Excel is hidden again whether or not any project rows were found.
        Close_rrcd()
        MyXl.Application.Visible = False

    End Sub

End Module

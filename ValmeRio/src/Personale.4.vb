' Loads the personnel records into DataGrid1. Ridimensiona builds a SELECT over personale joined
' to its lookup tables and narrows it by whichever of the project, site, year and contact filters
' are set. It runs the query through Apri_Cs and cs and binds the rows, then lays out the grid by
' column position, so the SELECT order and the index-based width, visibility, format and header
' settings must change together. Last, it restores the saved row position from PosDgv1 and
' PosStart1 and calls TraduciFormDataGrid_Personale.
Imports System.Data.SqlClient

Partial Class Personale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so other parts of the partial Personale class can handle its events with
    ''' Handles clauses.
    ''' </summary>
    Public WithEvents Importo As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Rebuilds the query and the grid from scratch on each call; sql is reassigned first, so no
    ''' filter text from an earlier call survives.
    ''' </summary>
    Private Sub Ridimensiona()
        ' From here a failing statement is skipped and execution goes on, so a failed query or a
        ' missing column or row index does not stop the layout steps that follow.
        On Error Resume Next

        ' The 41 selected columns become grid indices 0 to 40 in this order: descriptions 0 to 6,
        ' contract dates 7 to 9, amounts from 13, Mese1 to Mese12 at 18 to 29, Salariopagato 30,
        ' Annullamento 31 and the id columns 32 to 40.
        sql = "SELECT "

        sql += vbCrLf & " PR.titolobreve, "
        sql += vbCrLf & " TT.TipoContatto, "
        sql += vbCrLf & " P.Cognome,"
        sql += vbCrLf & " E.città, "
        sql += vbCrLf & " F.DescrizioneFunzione, "
        sql += vbCrLf & " C.Contoreport, "
        sql += vbCrLf & " C.NomeConto, "
        sql += vbCrLf & " P.DataContratto, "
        sql += vbCrLf & " P.datastart,  "
        sql += vbCrLf & " P.datafine, "
        sql += vbCrLf & " T.TipoContributo, "
        sql += vbCrLf & " P.anno, "
        sql += vbCrLf & " V.Descrizione, "
        sql += vbCrLf & " P.Salario, "
        sql += vbCrLf & " P.diaria,"
        sql += vbCrLf & " P.giorni, "
        sql += vbCrLf & " P.ImportoNetto, "
        sql += vbCrLf & " P.Importo,"
        sql += vbCrLf & "  P.Mese1,"
        sql += vbCrLf & "  P.Mese2,"
        sql += vbCrLf & "  P.Mese3,"
        sql += vbCrLf & "  P.Mese4,"
        sql += vbCrLf & "  P.Mese5,"
        sql += vbCrLf & "  P.Mese6,"
        sql += vbCrLf & "  P.Mese7,"
        sql += vbCrLf & "  P.Mese8,"
        sql += vbCrLf & "  P.Mese9,"
        sql += vbCrLf & "  P.Mese10,"
        sql += vbCrLf & "  P.Mese11,"
        sql += vbCrLf & "  P.Mese12,"
        sql += vbCrLf & " P.Salariopagato, "
        sql += vbCrLf & " P.Annullamento, "
        sql += vbCrLf & " P.IdTipoContributo, "
        sql += vbCrLf & " P.IdFunzione, "
        sql += vbCrLf & " P.idPersona,"
        sql += vbCrLf & " P.idContatto, "
        sql += vbCrLf & " P.idProgetto, "
        sql += vbCrLf & " P.idTipoContatto,"
        sql += vbCrLf & " P.idconto,"
        sql += vbCrLf & " P.idsede, "
        sql += vbCrLf & " P.idValuta "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " personale AS P "
        ' Every lookup is a LEFT JOIN, so a personale row with an unmatched id still appears, with
        ' null in that lookup's column.
        sql += vbCrLf & " left JOIN funzione AS F "
        sql += vbCrLf & " ON P.IdFunzione = F.IdFunzione"
        sql += vbCrLf & " left JOIN elencosedi AS E "
        sql += vbCrLf & " ON P.Idsede = E.idsede"
        sql += vbCrLf & " left JOIN progetti AS PR "
        sql += vbCrLf & " ON P.Idprogetto = Pr.id"
        sql += vbCrLf & " left JOIN tipocontributo AS T "
        sql += vbCrLf & " ON P.IdTipoContributo = T.IdTipoContributo "
        sql += vbCrLf & " left JOIN Conti AS C "
        sql += vbCrLf & " ON P.IdConto = C.Idconto "
        sql += vbCrLf & " left JOIN tipocontatto AS TT "
        sql += vbCrLf & " ON P.IDTipoContatto = TT.IDTipoContatto "
        sql += vbCrLf & " left JOIN Valute AS V "
        sql += vbCrLf & " ON P.IDValuta = V.ID "

        ' Each filter follows one pattern. If the text already holds WHERE, InStr returns a
        ' position above zero and the clause is joined with and. Otherwise WHERE is added and the
        ' GoTo skips the and. With project 5 and site 2 set, the result is WHERE P.idProgetto=5
        ' and P.idsede=2.
        If Not IsNothing.IsNt(C_Progetto) Then
            If InStr(1, sql, "WHERE") Then
            Else
                sql += vbCrLf & " WHERE "
                GoTo AMG
            End If
            sql += vbCrLf & " and "
AMG:
            ' The value is concatenated without quotes, so it must render as a plain number for
            ' the SQL to parse.
            sql += vbCrLf & " P.idProgetto=" & C_Progetto
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            If InStr(1, sql, "WHERE") Then
            Else
                sql += vbCrLf & " WHERE "
                GoTo RUO
            End If
            sql += vbCrLf & " and "
RUO:
            sql += vbCrLf & " P.idsede=" & C_Sede
        End If


        If Not IsNothing.IsNt(Anno) Then

            If InStr(1, sql, "WHERE") Then
            Else
                sql += vbCrLf & " WHERE "
                GoTo ERT
            End If
            sql += vbCrLf & " and "
ERT:
            ' Val reads only the leading number in the box, so empty or non-numeric text filters
            ' on anno=0 rather than failing.
            sql += vbCrLf & " P.anno=" & Val(Anno.Text)
        End If


        If Not IsNothing.IsNt(C_Contatto1) Then
            If InStr(1, sql, "WHERE") Then
            Else
                sql += vbCrLf & " WHERE "
                GoTo ZXC
            End If
            sql += vbCrLf & " and "
ZXC:
            sql += vbCrLf & " P.idcontatto=" & C_Contatto1
        End If


        ' Rows are grouped by surname, then contact and project, and each contract's entries are
        ' ordered by contract date, year and period.
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " P.cognome, "
        sql += vbCrLf & " P.idcontatto, "
        sql += vbCrLf & " P.idprogetto, "
        sql += vbCrLf & " P.DataContratto, "
        sql += vbCrLf & " P.anno, "
        sql += vbCrLf & " P.datastart, "
        sql += vbCrLf & " P.datafine "

        Apri_Cs()

        ' A fresh DataTable replaces Elenco, and Load pulls every row from the reader before the
        ' command is disposed.
        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' Keeps in StringaExportDataGrid1 the exact query text that filled the grid.
        StringaExportDataGrid1 = Command01.CommandText

        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader())
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim aBindingSource = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = aBindingSource

        If DataGrid1.DataSource IsNot Nothing Then
            For Each DGVC As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is replaced by a DataGridViewAutoFilterColumnHeaderCell built
                ' from the old one, and each column gets a 10.2-pixel Microsoft Sans Serif font.
                DGVC.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(DGVC.HeaderCell)
                DGVC.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2!, _
            Drawing.GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19

        ' Cs_close runs only after the rows are in Elenco, so the grid works from the in-memory
        ' table.
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True

        On Error Resume Next
        On Error Resume Next


        ' Locks each column as well as the grid, so no cell can be edited.
        For i = 0 To (DataGrid1.Columns.Count() - 1)
            DataGrid1.Columns(i).ReadOnly = True
        Next i


        ' Widths are set by position and assume the SELECT order above. GG, at 15, is hidden.
        DataGrid1.Columns(0).Width = 180
        DataGrid1.Columns(1).Width = 150
        DataGrid1.Columns(2).Width = 180
        DataGrid1.Columns(3).Width = 120
        DataGrid1.Columns(4).Width = 120
        DataGrid1.Columns(5).Width = 100

        DataGrid1.Columns(6).Width = 150
        DataGrid1.Columns(7).Width = 90
        DataGrid1.Columns(8).Width = 90
        DataGrid1.Columns(9).Width = 90
        DataGrid1.Columns(10).Width = 100
        DataGrid1.Columns(11).Width = 80
        DataGrid1.Columns(12).Width = 70
        DataGrid1.Columns(13).Width = 100
        DataGrid1.Columns(14).Width = 100
        DataGrid1.Columns(15).Visible = False
        DataGrid1.Columns(16).Width = 110
        DataGrid1.Columns(17).Width = 120
        DataGrid1.Columns(18).Width = 100
        DataGrid1.Columns(19).Width = 100
        DataGrid1.Columns(20).Width = 100
        DataGrid1.Columns(21).Width = 100
        DataGrid1.Columns(22).Width = 100
        DataGrid1.Columns(23).Width = 100
        DataGrid1.Columns(24).Width = 100
        DataGrid1.Columns(25).Width = 100
        DataGrid1.Columns(26).Width = 100
        DataGrid1.Columns(27).Width = 100
        DataGrid1.Columns(28).Width = 100
        DataGrid1.Columns(29).Width = 100
        DataGrid1.Columns(30).Width = 100
        DataGrid1.Columns(31).Width = 70


        ' Indices 32 to 40 are the id columns. They stay in the row data but are not shown.
        DataGrid1.Columns(32).Visible = False
        DataGrid1.Columns(33).Visible = False
        DataGrid1.Columns(34).Visible = False

        DataGrid1.Columns(35).Visible = False
        DataGrid1.Columns(36).Visible = False
        DataGrid1.Columns(37).Visible = False
        DataGrid1.Columns(38).Visible = False
        DataGrid1.Columns(39).Visible = False
        DataGrid1.Columns(40).Visible = False


        For i = 17 To 17
            DataGrid1.Columns(i).Width = 120
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = _
                DataGridViewContentAlignment.MiddleRight
        Next i

        For i = 30 To 30
            DataGrid1.Columns(i).Width = 120
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = _
                DataGridViewContentAlignment.MiddleRight
        Next i

        For i = 18 To 29
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = _
                DataGridViewContentAlignment.MiddleRight
        Next i


        ' This range runs after the blocks for 17 and 30, so those columns end at width 100. It
        ' gives each column from 13 on the four-decimal, right-aligned format.
        For i = 13 To 44
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = _
                DataGridViewContentAlignment.MiddleRight
        Next i

        For i = 16 To 16
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = _
                DataGridViewContentAlignment.MiddleRight
        Next i

        ' This block is applied last, so column 24 (Mese7) shows two decimals while the other
        ' month columns keep four.
        For i = 24 To 24
            DataGrid1.Columns(i).DefaultCellStyle.Format = _
                "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = _
                DataGridViewContentAlignment.MiddleRight
        Next i

        ' Headers are replaced only for columns 0 to 3, 7 to 16, 30 and 31. The others keep their
        ' query field names, such as Contoreport or Mese1.
        DataGrid1.Columns(0).HeaderText = "Progetto"
        DataGrid1.Columns(1).HeaderText = "Tipo " & vbCrLf & "Contratto"
        DataGrid1.Columns(2).HeaderText = "Collaboratore"
        DataGrid1.Columns(3).HeaderText = "Sede" & vbCrLf & "Pagamento"

        DataGrid1.Columns(7).HeaderText = """Data " & vbCrLf & """Contratto"""""
        DataGrid1.Columns(8).HeaderText = "Data In." & vbCrLf & "Contratto"
        DataGrid1.Columns(9).HeaderText = "Data End" & vbCrLf & "Funzione"
        DataGrid1.Columns(10).HeaderText = "Tipo" & vbCrLf & "Contratto"
        DataGrid1.Columns(11).HeaderText = "Anno" & vbCrLf & "emol."
        DataGrid1.Columns(12).HeaderText = "Curr"
        DataGrid1.Columns(13).HeaderText = "Comp." & vbCrLf & "mensili"
        DataGrid1.Columns(14).HeaderText = "Diaria"
        DataGrid1.Columns(15).HeaderText = " GG"
        DataGrid1.Columns(16).HeaderText = "Importo" & vbCrLf & "Mese"
        DataGrid1.Columns(30).HeaderText = "Emol." & vbCrLf & "pagati"
        DataGrid1.Columns(31).HeaderText = "Contr." & vbCrLf & "Nullo"

        On Error Resume Next
        ' Clears the selection the grid gives its first row after binding. If there is no row 0,
        ' the error is skipped.
        DataGrid1.Rows(0).Selected = False

        ' When a saved position exists, the grid scrolls so that row PosStart1 is first on screen.
        ' It deselects that row and row 0, then selects row PosDgv1, so a refresh returns to the
        ' same row index.
        If Not IsNothing.IsNt(PosDgv1) Then


            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1

            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False

            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True

        End If

        ' Runs after every header and format is set, so nothing here overwrites what it changes on
        ' the grid.
        TraduciFormDataGrid_Personale()

    End Sub


End Class

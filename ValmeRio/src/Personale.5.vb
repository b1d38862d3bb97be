' Lists staff records from the personale table in DataGrid1, filtered by project, site and year
' and sorted by the column chosen through an index. The listing method builds the SQL text in the
' shared sql field, runs it through cs and Command01, and loads the result into Elenco. It then
' binds the grid, configures every column by its position, and restores the earlier scroll and
' selection from PosStart1 and PosDgv1. Two other handlers keep Label25 and the grid sized to the
' form and call Back_Form when the form closes. The last handler recomputes the amount in
' ImportoNetto from the allowance and salary each time that field is entered.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Data.SqlClient
Partial Friend Class Personale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Top banner label; the Resize handler stretches it across the full form width at position
    ''' 0,0.
    ''' </summary>
    Public WithEvents Label25 As Label

    ''' <summary>
    ''' Rebuilds the query, reloads the grid and reapplies its layout. CI picks the ORDER BY and
    ''' uses the same positions as the select list below. For example, CI = 4 sorts by E.città, then
    ''' surname, project title and the three contract dates.
    ''' </summary>
    Private Sub RidimensionaHC(ByRef CI As Short)

        ' Errors are skipped for the whole routine. If the query fails, the grid can end up bound
        ' to an empty table, and each column setup line that then fails is passed over silently.
        On Error Resume Next

        ' The order of this select list fixes the grid column indices used further down, from 0
        ' for P.idPersona to 34 for P.idValuta. Inserting or moving a field shifts every header,
        ' width, format and Visible setting, and every CI case.
        sql = "SELECT "
        sql = sql & vbCrLf & " P.idPersona,"
        sql = sql & vbCrLf & " PR.titolobreve, "
        sql = sql & vbCrLf & " TT.TipoContatto, "
        sql = sql & vbCrLf & " P.Cognome,"

        sql = sql & vbCrLf & " E.città, "
        sql = sql & vbCrLf & " P.IdFunzione, "
        sql = sql & vbCrLf & " F.DescrizioneFunzione, "
        sql = sql & vbCrLf & " C.Contoreport, "
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " P.DataContratto, "
        sql = sql & vbCrLf & " P.datastart,  "
        sql = sql & vbCrLf & " P.datafine, "
        sql = sql & vbCrLf & " P.DataProrogata, "
        sql = sql & vbCrLf & " P.DataFunzione, "
        sql = sql & vbCrLf & " P.CessateFunzioni, "
        sql = sql & vbCrLf & " P.DurataContratto, "
        sql = sql & vbCrLf & " P.IdTipoContributo, "
        sql = sql & vbCrLf & " T.TipoContributo, "
        sql = sql & vbCrLf & " P.idContatto, "
        sql = sql & vbCrLf & " P.anno, "
        sql = sql & vbCrLf & " V.Descrizione, "
        sql = sql & vbCrLf & " P.Salario, "
        sql = sql & vbCrLf & " P.diaria,"
        sql = sql & vbCrLf & " P.DiariaMax,"
        sql = sql & vbCrLf & " P.giorni, "
        sql = sql & vbCrLf & " P.ImportoNetto, "
        sql = sql & vbCrLf & " P.ContrMae, "
        sql = sql & vbCrLf & " P.Salariopagato, "
        sql = sql & vbCrLf & " P.Donazione, "
        sql = sql & vbCrLf & " P.Annullamento, "
        sql = sql & vbCrLf & " P.idProgetto, "
        sql = sql & vbCrLf & " P.idTipoContatto,"
        sql = sql & vbCrLf & " P.idconto,"
        sql = sql & vbCrLf & " P.idsede, "
        sql = sql & vbCrLf & " P.idValuta "
        sql = sql & vbCrLf & " FROM "
        ' Every join is a LEFT JOIN, so a staff row is still listed when its function, site,
        ' project, contribution type, account, contract type or currency is missing; the lookup
        ' columns then come back as DBNull.
        sql = sql & vbCrLf & " personale AS P "
        sql = sql & vbCrLf & " left JOIN funzione AS F "
        sql = sql & vbCrLf & " ON P.IdFunzione = F.IdFunzione"
        sql = sql & vbCrLf & " left JOIN elencosedi AS E "
        sql = sql & vbCrLf & " ON P.Idsede = E.idsede"
        sql = sql & vbCrLf & " left JOIN progetti AS PR "
        sql = sql & vbCrLf & " ON P.Idprogetto = Pr.id"
        sql = sql & vbCrLf & " left JOIN tipocontributo AS T "
        sql = sql & vbCrLf & " ON P.IdTipoContributo = T.IdTipoContributo "
        sql = sql & vbCrLf & " left JOIN Conti AS C "
        sql = sql & vbCrLf & " ON P.IdConto = C.Idconto "
        sql = sql & vbCrLf & " left JOIN tipocontatto AS TT "
        sql = sql & vbCrLf & " ON P.IDTipoContatto = TT.IDTipoContatto "
        sql = sql & vbCrLf & " left JOIN Valute AS V "
        sql = sql & vbCrLf & " ON P.IDValuta = V.ID "
        ' Each filter checks whether the text already holds WHERE. The first filter present opens
        ' the WHERE clause and jumps past the " and ". Each later filter adds " and " before its
        ' condition. For example, with no project but a site of 3 and a year of 5, the clause
        ' becomes WHERE P.idsede=3 and P.anno=5.
        If Not IsNothing.IsNt(C_Progetto) Then
            If InStr(1, sql, "WHERE") Then
            Else
                sql = sql & vbCrLf & " WHERE "
                GoTo FiltroProgetto
            End If
            sql = sql & vbCrLf & " and "
' The label sits on the condition line, so the GoTo from the new-WHERE branch skips only the " and
' " line above.
FiltroProgetto: sql = sql & vbCrLf & " P.idProgetto=" & C_Progetto
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            If InStr(1, sql, "WHERE") Then
            Else
                sql = sql & vbCrLf & " WHERE "
                GoTo FiltroSede
            End If
            sql = sql & vbCrLf & " and "
FiltroSede: sql = sql & vbCrLf & " P.idsede=" & C_Sede
        End If


        ' The year comes from the Anno control's text through Val, which reads the leading digits
        ' only: "12abc" gives 12, and text with no leading digits gives 0.
        If Not IsNothing.IsNt(Anno) Then
            If InStr(1, sql, "WHERE") Then
            Else
                sql = sql & vbCrLf & " WHERE "
                GoTo FiltroAnno
            End If
            sql = sql & vbCrLf & " and "
FiltroAnno: sql = sql & vbCrLf & " P.anno=" & Val(Anno.Text)
        End If



        ' ORDER BY is always added. Every branch below writes at least one field, so the clause is
        ' never left empty.
        sql = sql & vbCrLf & " ORDER BY "
        ' Apart from case 0, each case sorts first by the field at that position in the select
        ' list. It then breaks ties by surname, project title and the contract dates, leaving out
        ' whichever of those already came first.
        Select Case CI     'ordina
            ' Sorting by id alone gives no secondary keys.
            Case 0 'idPersona
                sql = sql & vbCrLf & " P.idPersona "
            ' Case 30 below, whose select-list field is P.idProgetto, writes the same keys in the
            ' same order as this case.
            Case 1 'progetto
                sql = sql & vbCrLf & " PR.titolobreve, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 2
                sql = sql & vbCrLf & " TT.TipoContatto, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 3 'collaboratore
                sql = sql & vbCrLf & " P.Cognome,"
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 4
                sql = sql & vbCrLf & " E.città, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 5
                sql = sql & vbCrLf & " P.IdFunzione, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 6
                sql = sql & vbCrLf & " F.DescrizioneFunzione, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 7
                sql = sql & vbCrLf & " C.Contoreport, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 8
                sql = sql & vbCrLf & " C.NomeConto, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 9
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "

            Case 10
                sql = sql & vbCrLf & " P.datastart,  "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datafine "
            Case 11
                sql = sql & vbCrLf & " P.datafine, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart "
            Case 12
                sql = sql & vbCrLf & " P.DataProrogata, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 13
                sql = sql & vbCrLf & " P.DataFunzione, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 14
                sql = sql & vbCrLf & " P.CessateFunzioni, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 15
                sql = sql & vbCrLf & " P.DurataContratto, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 16
                sql = sql & vbCrLf & " P.IdTipoContributo, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 17
                sql = sql & vbCrLf & " T.TipoContributo, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 18
                sql = sql & vbCrLf & " P.idcontatto, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 19
                sql = sql & vbCrLf & "P.anno, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 20
                sql = sql & vbCrLf & " V.Descrizione, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 21
                sql = sql & vbCrLf & " P.Salario, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 22
                sql = sql & vbCrLf & " P.diaria,"
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 23
                sql = sql & vbCrLf & " P.DiariaMax,"
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 24
                sql = sql & vbCrLf & " P.giorni, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 25
                sql = sql & vbCrLf & " P.ImportoNetto, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 26
                sql = sql & vbCrLf & " P.ContrMae, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 27
                sql = sql & vbCrLf & " P.Salariopagato, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 28
                sql = sql & vbCrLf & " P.Donazione, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 29
                sql = sql & vbCrLf & " P.Annullamento, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 30
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 31 'Idtipocontatto
                sql = sql & vbCrLf & " P.idTipoContatto,"
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 32 'IdConto
                sql = sql & vbCrLf & " P.idconto,"
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 33 'idsede
                sql = sql & vbCrLf & " P.idsede, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            Case 34
                sql = sql & vbCrLf & " P.idValuta, "
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
            ' Any CI outside 0 to 34 falls back to surname, project title and dates.
            Case Else
                sql = sql & vbCrLf & " P.cognome, "
                sql = sql & vbCrLf & " PR.TITOLOBREVE, "
                sql = sql & vbCrLf & " P.DataContratto, "
                sql = sql & vbCrLf & " P.datastart, "
                sql = sql & vbCrLf & " P.datafine "
        End Select


        ' Elenco is replaced with a new table on every call, so rows from the previous load never
        ' mix with the new result.
        Apri_Cs() : Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' Holds the exact SQL text that filled the grid, filters and sort included.
        StringaExportDataGrid1 = Command01.CommandText
        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader())
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        ' The grid is bound through a BindingSource over Elenco rather than to the table directly.
        Dim rs As New BindingSource(Elenco, Nothing)
        ' Editing is switched on while binding and setting up the header cells. It is switched off
        ' again only after the connection is closed.
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = rs
        If Not DataGrid1.DataSource Is Nothing Then
            For Each clm As DataGridViewColumn In DataGrid1.Columns
                ' Each column's existing header cell is wrapped in an auto-filter header cell, and
                ' every column gets the same 10.2-pixel font.
                clm.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(clm.HeaderCell)
                'questo è il punto dove formatto il font del DataGrid
                clm.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        ' The row template affects rows created after this point.
        DataGrid1.RowTemplate.Height = 19
        ' The connection can be closed here because the rows already sit in Elenco and the grid
        ' reads from there.
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True
        On Error Resume Next
        On Error Resume Next
        ' Besides the grid-wide flag, each column is also marked read-only one by one.
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        ' From here on, columns are addressed only by index. Each index must match the position in
        ' the select list above.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Progetto"
        DataGrid1.Columns(1).Width = 200

        DataGrid1.Columns(2).HeaderText = "Tipo " & vbCrLf & "Contratto"
        DataGrid1.Columns(2).Visible = False

        DataGrid1.Columns(3).HeaderText = "Collaboratore"
        DataGrid1.Columns(3).Width = 200

        DataGrid1.Columns(4).HeaderText = "Sede" & vbCrLf & "Pagamento"
        DataGrid1.Columns(4).Width = 120

        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(5).HeaderText = ""

        DataGrid1.Columns(6).HeaderText = "Descrizione" & vbCrLf & "funzione"
        DataGrid1.Columns(6).Width = 180

        DataGrid1.Columns(7).HeaderText = "Budget" & vbCrLf & "Line"

        DataGrid1.Columns(8).HeaderText = ""
        DataGrid1.Columns(9).HeaderText = "Data" & vbCrLf & "Contratto"
        ' Columns 9 to 14 share one width and centring. Of these, 12, 13 and 14 are hidden just
        ' below.
        For i = 9 To 14
            DataGrid1.Columns((i)).Width = 110
            DataGrid1.Columns((i)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next i

        DataGrid1.Columns(10).HeaderText = "Data In." & vbCrLf & "Contratto"
        DataGrid1.Columns(11).HeaderText = "Data End" & vbCrLf & "Contratto"
        DataGrid1.Columns(12).HeaderText = "Data " & vbCrLf & "Prorogata"
        DataGrid1.Columns(12).Visible = False : DataGrid1.Columns(12).Visible = False
        DataGrid1.Columns(13).HeaderText = "Data In." & vbCrLf & "Funzione"
        DataGrid1.Columns(13).Visible = False : DataGrid1.Columns(13).Visible = False
        DataGrid1.Columns(14).HeaderText = "Data End" & vbCrLf & "Funzione"
        DataGrid1.Columns(14).Visible = False
        DataGrid1.Columns(15).HeaderText = "Durata" & vbCrLf & "Contratto"
        DataGrid1.Columns(15).Visible = False
        DataGrid1.Columns(16).HeaderText = ""
        DataGrid1.Columns(16).Visible = False
        DataGrid1.Columns(17).HeaderText = "Tipo" & vbCrLf & "Contratto"
        DataGrid1.Columns(17).Visible = False
        DataGrid1.Columns(17).Width = 100
        DataGrid1.Columns(17).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        DataGrid1.Columns(18).Visible = False
        DataGrid1.Columns(18).Width = 120
        DataGrid1.Columns(18).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(19).HeaderText = "Anno" & vbCrLf & "emol."
        DataGrid1.Columns(19).Visible = False
        DataGrid1.Columns(19).Width = 50
        DataGrid1.Columns(20).HeaderText = "Curr"
        DataGrid1.Columns(20).Width = 50
        DataGrid1.Columns(21).HeaderText = "Comp." & vbCrLf & "mensili"
        DataGrid1.Columns(21).Width = 110
        DataGrid1.Columns(22).HeaderText = "Diaria"
        DataGrid1.Columns(22).Width = 80
        DataGrid1.Columns(23).HeaderText = "Diaria" & vbCrLf & " Max"
        DataGrid1.Columns(23).Visible = False

        DataGrid1.Columns(24).HeaderText = " GG"
        DataGrid1.Columns(24).Visible = False
        DataGrid1.Columns(25).HeaderText = "Importo" & vbCrLf & "Mese"
        DataGrid1.Columns(25).Width = 120
        DataGrid1.Columns(26).HeaderText = "Contr." & vbCrLf & " MAE"
        DataGrid1.Columns(26).Visible = False
        DataGrid1.Columns(26).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(27).HeaderText = "Emol." & vbCrLf & "pagati"
        DataGrid1.Columns(27).Visible = False

        DataGrid1.Columns(28).Visible = False
        DataGrid1.Columns(28).HeaderText = "Donazione"
        DataGrid1.Columns(28).Width = 80
        DataGrid1.Columns(28).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(29).HeaderText = "Contr." & vbCrLf & "Nullo"
        DataGrid1.Columns(29).Width = 80
        DataGrid1.Columns(29).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        DataGrid1.Columns(30).Visible = False
        DataGrid1.Columns(31).Visible = False
        DataGrid1.Columns(32).Visible = False
        DataGrid1.Columns(33).Visible = False
        ' With 35 fields, Count - 1 is column 34, the currency id.
        DataGrid1.Columns(DataGrid1.Columns.Count - 1).Visible = False

        ' Columns 21 to 25 (salary, allowance, maximum allowance, days and net amount) show four
        ' decimals right-aligned. With the current culture's separators, 1234.5 appears as
        ' 1,234.5000 or 1.234,5000.
        For i = 21 To 25
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Runs after the loop above, so column 24 ends with two decimals instead of four. Swapping
        ' the two loops would undo this.
        For i = 24 To 24
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        On Error Resume Next
        ' Clears the selection the grid places on its first row after binding. With no rows, the
        ' failing call is skipped.
        DataGrid1.Rows(0).Selected = False

        ' Scrolls back to PosStart1 and reselects row PosDgv1. An index past the new row count
        ' makes that statement fail, and it is skipped.
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        ' Called last, after every header, width and visibility has been set.
        TraduciFormDataGrid_Personale()

    End Sub
	''' <summary>
	''' Keeps the banner and the grid sized to the form on each resize.
	''' </summary>
	Private Sub Personale_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        On Error Resume Next
        Label25.Width = Me.Width

        ' Height is left out of the BoundsSpecified flags, so the 0 passed for it is ignored and
        ' the label keeps its height.
        Label25.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        ' The grid fills the form minus fixed margins. For a form 800 by 600 with the grid's top
        ' at 100, the grid becomes 771 wide and 408 high.
        DataGrid1.Width = Me.Width - 29
        DataGrid1.Height = Me.Height - DataGrid1.Top - 92

    End Sub
	''' <summary>
	''' Hands control back through Back_Form when the form closes; any error from that call is
	''' ignored.
	''' </summary>
	Private Sub Personale_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        Call Back_Form()

    End Sub

	''' <summary>
	''' Recomputes the net amount each time focus enters ImportoNetto, overwriting any value typed
	''' there earlier.
	''' </summary>
	Private Sub ImportoNetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoNetto.Enter

		' A date, allowance or salary that does not convert is skipped, as Visualizza does: an
		' empty or invalid allowance or salary gives 0,00.
		On Error Resume Next
		' DayOfyear, MonthOfYear and mesi are not declared here, so the values set in this handler
		' remain in those shared variables after it returns.
		DayOfyear = 26
		' DateDiff by month counts month boundaries crossed, and Abs makes the order of the two
		' dates irrelevant. Two dates in the same month give 1; an end date three calendar months
		' after the start gives 3 + 1 = 4.
		MonthOfYear = Math.Abs(DateDiff(Microsoft.VisualBasic.DateInterval.Month, CDate(DataStart.Text), CDate(DataFine.Text))) + 1
		mesi = MonthOfYear

		' Without valid dates the line above is skipped and mesi keeps the last count; the amount
		' below does not use it.
		Dim NewValuta As Decimal = CDec(DayOfyear * (CDbl(Diaria.Text) + 0) + (CDbl(salario.Text) + 0))
		' FormatNumber rounds to two decimals and groups digits by the current culture, so 1260
		' shows as 1,260.00 or 1.260,00.
		ImportoNetto.Text = FormatNumber(NewValuta, 2)
		With ImportoNetto
			' Selecting the whole text means the next keystroke replaces the computed amount
			' instead of being appended to it.
			.Select(0, Len(.Text))
		End With

	End Sub
End Class

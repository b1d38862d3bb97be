' Fills a lookup workbook for one site. It opens a template workbook from the temp folder, moves
' to its "Filtri" sheet and resets the font on every cell. It then writes the results of five
' queries at fixed anchor cells and saves the workbook under the given name. Each query is a SQL
' string with the site id joined in and is handed to ExportRsetInXls. Excel is shown while data is
' written and hidden again before saving.
Imports Microsoft.VisualBasic
Imports System
Imports system.Data
Imports Microsoft.Office.Interop
Imports system.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports MySql.Data.MySqlClient
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module Per_excel
    ''' <summary>
    ''' Both parameters are ByRef but are only read; C_Sede is joined as text into each WHERE
    ''' clause.
    ''' </summary>
    Public Sub Crea_ExcelSede(ByRef txtFile As String, ByRef C_Sede As Double)
        Dim NomeFile As String = ""
        Dim baseStringa As String
        baseStringa = VariabiliComuni.NomeFolderTemp & "\ContabilitaProgettoPD.xlsx"
        ' GetExcel has to run first, since every later step goes through GestisciExcel.MyXl and
        ' xlSheet.
        GetExcel(baseStringa)
        GestisciExcel.MyXl.Application.Visible = True
        baseStringa = "Filtri"
        FocusSheet(baseStringa)
        ' Selecting all cells makes both With blocks below act on the whole sheet; the second
        ' repeats the first and adds size 8.
        GestisciExcel.MyXl.Application.Cells.Select()
        GestisciExcel.xlSheet.Range("A1").Activate()
        With GestisciExcel.MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With GestisciExcel.MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' Only open projects are listed (chiuso of 0 or null), for this site plus the project with
        ' id 10000001.
        TblInput = "Select TitoloBreve from progetti where (chiuso =0 or chiuso is null) and (id = 10000001 or idsede = " & C_Sede & ") order by titolobreve"
        ExportRsetInXls("A2", TblInput)
        Close_rrcd()
        sql = "SELECT "
        sql = sql & vbCrLf & "  valuteloco.Descrizione AS Descrizione"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " valuteloco "
        sql = sql & vbCrLf & " where (valuteloco.IdSede = " & C_Sede
        ' Lists currencies of this site plus the one with id 1001; GROUP BY drops repeated
        ' descriptions.
        sql = sql & vbCrLf & ") or (valuteloco.id = 1001) "
        sql = sql & vbCrLf & " GROUP BY  "
        sql = sql & vbCrLf & " valuteloco.Descrizione  "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " valuteloco.Descrizione"
        ExportRsetInXls("B2", sql)

        ' From here to On Error GoTo 0, a failing step is skipped and execution goes on with the
        ' next statement.
        On Error Resume Next
        sql = "select  "
        sql = sql & vbCrLf & " conti.contoreport"
        sql = sql & vbCrLf & ", conti.NomeConto"
        sql = sql & vbCrLf & " from  conti "
        sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        ' The WHERE clause filters on ContiDipendenze.idsede, so accounts with no ContiDipendenze
        ' row drop out.
        sql = sql & vbCrLf & " left join ContiDipendenze  on conti.idconto = ContiDipendenze.idconto "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "   (ContiDipendenze.idsede = 1)"
        sql = sql & vbCrLf & "   or "
        sql = sql & vbCrLf & "   (ContiDipendenze.idsede = " & C_Sede & ")"
        sql = sql & vbCrLf & "   )"
        ' Keeps accounts whose idmastro is 2 or 3, since BETWEEN includes both ends.
        sql = sql & vbCrLf & " and  (conti.idmastro between 2 and 3 )"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " conti.contoreport "
        sql = sql & vbCrLf & ", conti.NomeConto"
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " conti.contoreport,conti.nomeconto"
        ExportRsetInXls("C2", sql)


        sql = "SELECT  "
        sql = sql & vbCrLf & " Progetti.TitoloBreve, "
        sql = sql & vbCrLf & " ContoReport, "
        ' In SQL, a null in FirstBudget or Revisions makes Budget null.
        sql = sql & vbCrLf & " nomeconto as descrizione, FirstBudget+ Revisions as Budget"
        sql = sql & vbCrLf & " FROM Progetti inner Join Conti on Progetti.id=conti.idprogetto"
        sql = sql & vbCrLf & " where (Progetti.chiuso =0 or Progetti.chiuso is null) and ("
        sql = sql & vbCrLf & " Progetti.id = 10000001 or "
        sql = sql & vbCrLf & " Progetti.idsede = " & C_Sede & ") "
        sql = sql & vbCrLf & " order by Progetti.id, Progetti.titolobreve,contoreport"
        ' This block and the contacts block start on row 3, while the first three start on row 2.
        ExportRsetInXls("F3", sql)

        sql = "SELECT  "
        sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe, contatti.Badge, contatti.NomeSocietà"
        sql = sql & vbCrLf & "FROM   contatti"
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica =  tipoanagrafica.IdTipoAnagrafica"
        ' With no GROUP BY, a contact that matches through several contattisedi rows appears once
        ' per row.
        sql = sql & vbCrLf & " left join contattisedi on contattisedi.idcontatto=contatti.idcontatto"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " contatti.idsede = " & C_Sede
        sql = sql & vbCrLf & " or contattisedi.idsede = " & C_Sede
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " order by tipoanagrafe,nomesocietà, badge"
        ExportRsetInXls("K3", sql)
        GestisciExcel.MyXl.Application.Visible = False

        ' Appending "" turns a Nothing txtFile into an empty string before SalvaXls.
        NomeFile = txtFile & ""
        SalvaXls(NomeFile)

        ' Restores normal error handling for the rest of the sub.
        On Error GoTo 0

    End Sub


End Module

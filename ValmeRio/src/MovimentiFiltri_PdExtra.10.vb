' Computes grouped balances from the double-entry movement tables and shows them in DataGrid2,
' hiding the other two grids. The form's check boxes decide, in one pass, which columns the SELECT
' returns, which lookup tables are joined, which filters apply and how rows are grouped and
' sorted, so these parts must be changed together. The finished text is kept in the shared sql and
' StringaExportDataGrid2 and loaded into the ElencoS table through cs and Command02. The table is
' then bound to the grid, whose columns are sized, formatted and hidden by fixed position.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports System.Drawing.Printing
Imports System.Management
Partial Friend Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' When checked together with CheckBox2, the query returns and groups by each row's
    ''' P.IsoValuta. Otherwise that column holds the literal 'Iso'.
    ''' </summary>
    Public WithEvents Check16 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' When checked and a GROUP BY is written, a HAVING clause drops groups whose currency and euro
    ''' totals are both zero.
    ''' </summary>
    Public WithEvents Check9 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Every SELECT column is written in every case, with a constant '' or 0 in its place when its
    ''' check box is off. This keeps the grid's column positions fixed, so the layout code below can
    ''' address columns by index. CheckBox2 is the only exception: it inserts three extra columns
    ''' after Euro and shifts every later one.
    ''' </summary>
    Private Sub RidimensionaSaldiLoco()

        ' Errors while the text is built are ignored. The handler changes to L1 just before the
        ' query runs.
        On Error Resume Next

        DataGrid2.Visible = True
        DataGrid1.Visible = False
        DataGrid3.Visible = False
        ElencoS = New DataTable
        ' The text is built into the shared sql field in the order SELECT, FROM, joins, filters,
        ' GROUP BY, ORDER BY. A field added to the SELECT must also be joined and grouped.
        sql = "SELECT "


        ' Check17 brings in the balance-ordering and group fields at positions 0 to 6. In both
        ' branches, Check15 decides whether account code and name fill positions 7 and 8.
        If Check17.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " OrdineBilancio.Ordine"
            sql = sql & vbCrLf & ", OrdineBilancio.IDMacro"
            sql = sql & vbCrLf & ", OrdineBilancio.Natura "
            sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem "
            sql = sql & vbCrLf & ", gruppicoge.Gruppi "
            sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "

            If Check15.CheckState = Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", C.contoreport"
                sql = sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql = sql & vbCrLf & ", '' as contoreport"
                sql = sql & vbCrLf & ", '' as nomeconto"
            End If
        Else
            sql = sql & vbCrLf & " 0 as Ordine"
            sql = sql & vbCrLf & ", 0 as IDMacro"
            sql = sql & vbCrLf & ", '' as Natura "
            sql = sql & vbCrLf & ", '' as IdGruppi "
            sql = sql & vbCrLf & ", '' as BudgetItem "
            sql = sql & vbCrLf & ", '' as Gruppi "
            sql = sql & vbCrLf & ", '' as Sottogruppi "

            If Check15.CheckState = Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", C.contoreport"
                sql = sql & vbCrLf & ", C.nomeconto  as nomeconto"
            Else
                sql = sql & vbCrLf & ", '' as contoreport"
                sql = sql & vbCrLf & ", '' as nomeconto"
            End If


        End If



        ' The badge column at position 9 comes from the movement itself, or from the contact's
        ' company name when CheckBox1 is checked. The C1 join below is added under the same
        ' Check17-or-Check15 condition.
        If Check17.CheckState = Windows.Forms.CheckState.Checked Or Check15.CheckState = Windows.Forms.CheckState.Checked Then
            If Not (CheckBox1.CheckState = Windows.Forms.CheckState.Checked) Then
                sql = sql & vbCrLf & ", P.badge  "
            Else
                sql = sql & vbCrLf & ", C1.Nomesocietà As Badge "
            End If

        Else
            sql = sql & vbCrLf & ", '' as badge  "
        End If
        If Check14.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", CC.nomesocietà as Deb_Creditor"
        Else
            sql = sql & vbCrLf & ", '' as Deb_Creditor "
        End If

        If Check8.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", V.Descrizione as Curr"
        Else
            sql = sql & vbCrLf & ", '' as Curr "
        End If

        ' These two sums are always present, at positions 12 and 13. Each is deposits minus
        ' withdrawals, in movement currency and in euro. For example, a group with deposits 100
        ' and withdrawals 30 shows 70.
        sql = sql & vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
        sql = sql & vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "

        ' With CheckBox2, positions 14 to 16 hold IsoValuta, the Report sum (DareRendiconto minus
        ' AvereRendiconto) and the average exchange rate. Every later column moves three places to
        ' the right.
        If CheckBox2.CheckState = Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", P.IsoValuta "
            Else
                sql = sql & vbCrLf & ", 'Iso' as IsoValuta "
            End If

            sql = sql & vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            sql = sql & vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
        End If


        If Check10.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", Progetti.TitoloBreve as Progetto "
        Else
            sql = sql & vbCrLf & ", '' as Progetto "
        End If

        ' The competence-site name is shown when Check11 is checked or a C_SedeCompetenza filter
        ' is set. Its join, grouping and sort below use the same condition.
        If Check11.CheckState = Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            sql = sql & vbCrLf & ", EE.Città as Comp "
        Else
            sql = sql & vbCrLf & ", '' as Comp "
        End If

        If Check12.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", EEE.Città as Field "
        Else
            sql = sql & vbCrLf & ", '' as Field"
        End If
        ' The id columns after the names follow the same check boxes, so each name column is
        ' grouped together with its key.
        If Check15.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.IdConto "
        Else
            sql = sql & vbCrLf & ", 0 as idconto"
        End If
        If Check17.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.IdGruppo "
        Else
            sql = sql & vbCrLf & ", 0 as IdGruppo "
        End If

        If Check10.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.IdProgettorendiconto "
        Else
            sql = sql & vbCrLf & ", 0 as IdProgettorendiconto "
        End If

        If Check11.CheckState = Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            sql = sql & vbCrLf & ", P.IdSedeCompetenza "
        Else
            sql = sql & vbCrLf & ", 0 as IdSedeCompetenza "
        End If
        If Check12.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.IdSedeAmm "
        Else
            sql = sql & vbCrLf & ", 0 as IdSedeAmm "
        End If

        If Check8.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.IdValuta "
        Else
            sql = sql & vbCrLf & ", 0 as IdValuta "
        End If
        If Check14.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & ", P.idcontatto"
        Else
            sql = sql & vbCrLf & ", 0 as IdContatto "
        End If



        ' CheckBox5 is tested first, then CheckBox6, otherwise partitadoppiaExtra is used. The
        ' chosen table is always aliased P, so the rest of the text works on any of the three.
        ' Only rows whose group exists in gruppicoge and whose macro appears in OrdineBilancio
        ' pass the inner joins.
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " OrdineBilancio "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
        sql = sql & vbCrLf & " INNER JOIN "

        If CheckBox5.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " PN_LocoExtra "
        Else
            If CheckBox6.CheckState = Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " PN_HQExtra  "
            Else
                sql = sql & vbCrLf & "  partitadoppiaExtra"
            End If
        End If

        sql = sql & vbCrLf & "   AS P    ON gruppicoge.IDGruppo = P.idgruppo"

        ' Inner joins drop movements with no matching lookup row, so ticking a detail column can
        ' also shrink the totals.
        If Check8.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN Valute AS V ON P.IdValuta = V.Id "
        End If

        If Check10.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        End If

        If Check11.CheckState = Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            sql = sql & vbCrLf & " INNER JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        End If

        If Check12.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        End If

        ' The account table C supplies the account-level fields and the C.idmastro or C.idmacro
        ' condition added after the where.
        If Check15.CheckState = Windows.Forms.CheckState.Checked Or Not IsNt(C_tipo) Or CheckBox5.CheckState = Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = Windows.Forms.CheckState.Checked Or CheckBox7.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " INNER JOIN conti AS C ON P.Idconto = C.idconto "
        End If

        ' Left joins keep movements that have no matching contact and leave the contact columns
        ' null.
        If Check14.CheckState = Windows.Forms.CheckState.Checked Or Not IsNt(C_tipo) Or CheckBox5.CheckState = Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = Windows.Forms.CheckState.Checked Or CheckBox7.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        End If

        If Check17.CheckState = Windows.Forms.CheckState.Checked Or Check15.CheckState = Windows.Forms.CheckState.Checked Then

            sql = sql & vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "

        End If


        ' F_Filtra adds the remaining filters, which may begin with their own where. A "where"
        ' anywhere in the text so far makes the next condition join with "and". Otherwise " where
        ' " is written and the GoTo skips the "and".
        sql = sql & F_Filtra()

        If InStr(1, sql, "where") <> 0 Then


        Else
            sql = sql & vbCrLf & " where "
            GoTo DopoWhere
        End If
        sql = sql & vbCrLf & " and "
DopoWhere:

        ' Exactly one condition on the account classification is always added. CheckBox8 keeps
        ' value 4, CheckBox10 keeps value 1, and otherwise 1 through 4 are kept. CheckBox8 wins
        ' when both are checked, and Check15 chooses between C.idmastro and C.idmacro.
        If CheckBox8.CheckState = Windows.Forms.CheckState.Checked Then
            If Check15.CheckState = Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " (C.idmastro = 4)   "
            Else
                sql = sql & vbCrLf & " (C.idmacro =4)   "
            End If

        Else
            If CheckBox10.CheckState = Windows.Forms.CheckState.Checked Then
                If Check15.CheckState = Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & " (C.idmastro = 1)   "
                Else
                    sql = sql & vbCrLf & " (C.idmacro =1)   "
                End If
            Else
                If Check15.CheckState = Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & " (C.idmastro between 1 and 4)   "
                Else
                    sql = sql & vbCrLf & " (C.idmacro between 1 and 4)   "
                End If
            End If
        End If



        ' This range always uses P.DataTransazione, whatever Check2 says, and applies only when
        ' both dates are entered. Between keeps both end days.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & "  and  "

            sql = sql & vbCrLf & " ( P.DataTransazione Between " & StringaData(DataInizio.Text) & " And " & StringaData(DataFine.Text) & ")"

        End If
        ' With a site set and Escluso true, a movement passes in two cases: the site is its
        ' competence site and its administrative site is not 1, or the site is its administrative
        ' site. For example, site 5 keeps a row with competence 5 and admin 3, and a row with
        ' admin 5, but not one with competence 5 and admin 1.
        If Not IsNt(C_SedeCompetenza) And Escluso = True Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeCompetenza & " and not p.idsedeamm = 1)"
            sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeCompetenza & ")"
            sql = sql & vbCrLf & "   )"
        End If
        ' Drops each movement whose transaction has a line on either closing account from
        ' Id_contoChiusuraP or Id_contoChiusuraE. Transactions are matched by NumeroTransazione
        ' and idsede in the NomeContabilità table, so every line of such a transaction is left out
        ' of the balances. The ids are joined into the text as bare values.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "


        ' campiGroup lists each non-constant, non-aggregate SELECT expression. lunghezzaMinima
        ' stays 0, so any text already in the list means the next field needs a leading comma.
        Dim campiGroup As String
        Dim lunghezzaMinima, inizioOrderBy As Short
        campiGroup = ""
        lunghezzaMinima = 0
        If Check17.CheckState = Windows.Forms.CheckState.Checked Then
            campiGroup = campiGroup & vbCrLf & " OrdineBilancio.Ordine"
            campiGroup = campiGroup & vbCrLf & ", OrdineBilancio.IDMacro"
            campiGroup = campiGroup & vbCrLf & ", OrdineBilancio.Natura "
            campiGroup = campiGroup & vbCrLf & ", gruppicoge.IdGruppi "
            campiGroup = campiGroup & vbCrLf & ", gruppicoge.BudgetItem "
            campiGroup = campiGroup & vbCrLf & ", gruppicoge.Gruppi "
            campiGroup = campiGroup & vbCrLf & ", gruppicoge.Sottogruppi "
            If Check15.CheckState = Windows.Forms.CheckState.Checked Then
                campiGroup = campiGroup & vbCrLf & ", C.contoreport"
                campiGroup = campiGroup & vbCrLf & ", C.nomeconto"
                campiGroup = campiGroup & vbCrLf & ", P.IdConto "
            End If

            If Check17.CheckState = Windows.Forms.CheckState.Checked Or Check15.CheckState = Windows.Forms.CheckState.Checked Then
                If Not (CheckBox1.CheckState = Windows.Forms.CheckState.Checked) Then
                    campiGroup = campiGroup & vbCrLf & ", P.badge  "
                Else
                    campiGroup = campiGroup & vbCrLf & ", C1.Nomesocietà  "
                End If
            Else
            End If

        Else
            If Check15.CheckState = Windows.Forms.CheckState.Checked Then
                campiGroup = campiGroup & vbCrLf & " C.contoreport"
                campiGroup = campiGroup & vbCrLf & ", C.nomeconto"
                campiGroup = campiGroup & vbCrLf & ", P.IdConto "
                If Not (CheckBox1.CheckState = Windows.Forms.CheckState.Checked) Then
                    campiGroup = campiGroup & vbCrLf & ", P.badge  "
                Else
                    campiGroup = campiGroup & vbCrLf & ", C1.Nomesocietà  "
                End If

            End If
        End If

        If Check17.CheckState = Windows.Forms.CheckState.Checked Or Check15.CheckState = Windows.Forms.CheckState.Checked Then

        End If

        ' P.badge is added here whenever Check17 or Check15 is checked, even after a branch above
        ' has added a badge expression. When CheckBox1 is on, both C1.Nomesocietà and P.badge end
        ' up grouped.
        If Check17.CheckState = Windows.Forms.CheckState.Checked Or Check15.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", P.badge  "
            Else
                campiGroup = campiGroup & vbCrLf & " P.badge  "
            End If

        End If

        If CheckBox2.CheckState = Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = Windows.Forms.CheckState.Checked Then
                If Len(campiGroup) > lunghezzaMinima Then
                    campiGroup = campiGroup & vbCrLf & ", P.IsoValuta "
                Else
                    campiGroup = campiGroup & vbCrLf & " P.IsoValuta "
                End If
            End If
        End If
        If Check8.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", V.Descrizione "
            Else
                campiGroup = campiGroup & vbCrLf & " V.Descrizione "
            End If

        End If

        If Check14.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", CC.nomesocietà "
            Else
                campiGroup = campiGroup & vbCrLf & " CC.nomesocietà "
            End If


        End If

        If Check10.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", Progetti.TitoloBreve "

            Else
                campiGroup = campiGroup & vbCrLf & " Progetti.TitoloBreve "
            End If

        End If

        If Check11.CheckState = Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", EE.Città "
            Else
                campiGroup = campiGroup & vbCrLf & " EE.Città "
            End If


        End If

        If Check12.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", EEE.Città "
            Else
                campiGroup = campiGroup & vbCrLf & " EEE.Città "
            End If

        End If

        If Check17.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", P.IdGruppo "
            Else
                campiGroup = campiGroup & vbCrLf & " P.IdGruppo "
            End If

        End If

        If Check10.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", P.IdProgettorendiconto "
            Else
                campiGroup = campiGroup & vbCrLf & " P.IdProgettorendiconto "
            End If

        End If

        If Check11.CheckState = Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", P.IdSedeCompetenza "
            Else
                campiGroup = campiGroup & vbCrLf & " P.IdSedeCompetenza "
            End If

        End If
        If Check12.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", P.IdSedeAmm "
            Else
                campiGroup = campiGroup & vbCrLf & " P.IdSedeAmm "
            End If

        End If

        If Check8.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", P.IdValuta "
            Else
                campiGroup = campiGroup & vbCrLf & " P.IdValuta "
            End If
        End If

        If Check14.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(campiGroup) > lunghezzaMinima Then
                campiGroup = campiGroup & vbCrLf & ", P.idcontatto "
            Else
                campiGroup = campiGroup & vbCrLf & " P.idcontatto "
            End If

        End If

        ' The HAVING text goes after the fields so that it follows GROUP BY. When no field is
        ' added, every non-aggregate column is a constant, so neither GROUP BY nor HAVING is
        ' written and the query returns a single row of totals.
        If Not IsNt(campiGroup) Then
            If Check9.CheckState = Windows.Forms.CheckState.Checked Then

                campiGroup = campiGroup & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                campiGroup = campiGroup & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
            End If



            sql = sql & vbCrLf & " GROUP BY " & vbCrLf & campiGroup
        End If


        ' inizioOrderBy marks where the sort list starts, so a longer text means a comma is
        ' needed. Later keys use the output aliases Curr, Comp and Field. If no key is added, the
        ' result is sorted by Euro.
        sql = sql & vbCrLf & " ORDER BY "

        inizioOrderBy = Len(sql)
        If Check17.CheckState = Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " Ordine"
            sql = sql & vbCrLf & ",  OrdineBilancio.IDMacro"
            sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
            sql = sql & vbCrLf & ", BudgetItem "
            If Check15.CheckState = Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & ", contoreport "
                sql = sql & vbCrLf & ", nomeconto "
            End If

        Else
            If Check15.CheckState = Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " contoreport "
                sql = sql & vbCrLf & ", nomeconto "
            End If


        End If
        If Check10.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(sql) > inizioOrderBy Then
                sql = sql & vbCrLf & ", TitoloBreve "

            Else
                sql = sql & vbCrLf & " TitoloBreve "
            End If


        End If
        If CheckBox2.CheckState = Windows.Forms.CheckState.Checked Then
            If Check16.CheckState = Windows.Forms.CheckState.Checked Then
                If Len(sql) > inizioOrderBy Then
                    sql = sql & vbCrLf & ", IsoValuta "
                Else
                    sql = sql & vbCrLf & " IsoValuta "
                End If

            End If
        End If
        If Check8.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(sql) > inizioOrderBy Then
                sql = sql & vbCrLf & ",  Curr"
            Else
                sql = sql & vbCrLf & "  Curr"
            End If
        End If
        If Check11.CheckState = Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            If Len(sql) > inizioOrderBy Then
                sql = sql & vbCrLf & ", Comp "
            Else
                sql = sql & vbCrLf & " Comp "
            End If

        End If
        If Check12.CheckState = Windows.Forms.CheckState.Checked Then
            If Len(sql) > inizioOrderBy Then
                sql = sql & vbCrLf & ", Field "
            Else
                sql = sql & vbCrLf & " Field "
            End If


        End If

        If Len(sql) = inizioOrderBy Then
            sql = sql & vbCrLf & " Euro "
        End If


        ' From here, errors go to L1. L1 shows the message, saves the failing sql through
        ' SalvaInTxtComando and resumes with the next statement.
        On Error GoTo L1

        Apri_Cs()
        ElencoS = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql

        ' The exact text that is run is kept in the form-level StringaExportDataGrid2.
        StringaExportDataGrid2 = Command02.CommandText


        ElencoS.Clear()
        ElencoS.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        DataGrid2.ReadOnly = False
        ' The table is bound through a BindingSource. Each header is then wrapped in an
        ' auto-filter header cell for column filtering in the grid.
        Dim BS As New BindingSource(ElencoS, Nothing)
        DataGrid2.DataSource = BS

        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
                col.DefaultCellStyle.BackColor = Color.LightGray
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        ' The grid is writable only while it is bound and formatted, and is read-only again
        ' afterwards. Each column is also set read-only near the end.
        DataGrid2.ReadOnly = True
        Cs_close(cs, Command02)


        ' This replaces the L1 handler, so from here an error such as a column index beyond the
        ' grid's count is skipped silently.
        On Error Resume Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = True
        Next
        DataGrid2.Visible = True
        DataGrid3.Visible = False
        DataGrid1.Visible = False


        ' Positions 0 and 1, Ordine and IDMacro, serve only as sort keys and are always hidden.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Visible = False

        If Check17.CheckState = Windows.Forms.CheckState.Checked Then
            DataGrid2.Columns(2).Width = 130
            DataGrid2.Columns(3).Width = 60
            DataGrid2.Columns(4).Width = 90
            DataGrid2.Columns(5).Width = 200
            DataGrid2.Columns(6).Width = 280
        Else
            DataGrid2.Columns(2).Visible = False
            DataGrid2.Columns(3).Visible = False
            DataGrid2.Columns(4).Visible = False
            DataGrid2.Columns(5).Visible = False
            DataGrid2.Columns(6).Visible = False
        End If


        If Check15.CheckState = Windows.Forms.CheckState.Checked Then
            DataGrid2.Columns(7).Width = 130
            DataGrid2.Columns(8).Width = 350
        Else
            DataGrid2.Columns(7).Visible = False
            DataGrid2.Columns(8).Visible = False
        End If

        ' Position 9 is the badge and is always visible.
        DataGrid2.Columns(9).Width = 90

        If Check14.CheckState = Windows.Forms.CheckState.Checked Then
            DataGrid2.Columns(10).Width = 350
        Else
            DataGrid2.Columns(10).Visible = False
        End If

        ' The currency description at position 11 stays visible at its default width even when
        ' Check8 is off.
        If Check8.CheckState = Windows.Forms.CheckState.Checked Then
            DataGrid2.Columns(11).Width = 70

        Else

        End If

        ' These widths are set first, and the blocks below override them according to the check
        ' boxes.
        DataGrid2.Columns(12).Width = 120
        DataGrid2.Columns(13).Width = 200
        DataGrid2.Columns(14).Width = 200
        DataGrid2.Columns(15).Width = 200
        DataGrid2.Columns(16).Width = 200
        DataGrid2.Columns(17).Width = 200

        DataGrid2.Columns(18).Width = 200
        DataGrid2.Columns(17).Width = 200

        ' With CheckBox2 checked, position 17 is Progetto and position 18 is Comp, which matches
        ' these two check boxes.
        If Check10.CheckState = Windows.Forms.CheckState.Checked Then
            DataGrid2.Columns(17).Width = 300
        Else
            DataGrid2.Columns(17).Visible = False
        End If

        If Check11.CheckState = Windows.Forms.CheckState.Checked Or Not IsNt(C_SedeCompetenza) Then
            DataGrid2.Columns(18).Width = 150
        Else
            DataGrid2.Columns(18).Visible = False

        End If
        ' Positions 12 and 13 are the Currency and Euro sums, right-aligned with two decimals.
        For i = 12 To 13
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' Position 15 gets the same amount format. With CheckBox2 checked, it is the Report sum.
        For i = 15 To 15
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        ' With CheckBox2, position 16 is the average exchange rate, shown with four decimals.
        ' Everything from position 20 on, the id columns, is hidden, and Field at 19 is shown only
        ' for Check12. Without CheckBox2 the three currency columns are absent, so Field falls at
        ' 16. Everything from 16 on is then hidden, except Field when Check12 is checked.
        If CheckBox2.CheckState = Windows.Forms.CheckState.Checked Then
            For i = 16 To 16
                DataGrid2.Columns(i).Width = 90
                DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.0000"

            Next
            For i = 20 To DataGrid2.Columns.Count - 1
                DataGrid2.Columns(i).Visible = False
            Next

            If Check12.CheckState = Windows.Forms.CheckState.Checked Then
                DataGrid2.Columns(19).Visible = True
                DataGrid2.Columns(19).Width = 120
            End If

        Else
            For i = 16 To DataGrid2.Columns.Count - 1
                DataGrid2.Columns(i).Visible = False

            Next


            If Check12.CheckState = Windows.Forms.CheckState.Checked Then
                DataGrid2.Columns(16).Visible = True
                DataGrid2.Columns(16).Width = 120
            Else
                DataGrid2.Columns(16).Visible = False
            End If
        End If
        ' Calcola_totali runs only after the data is loaded and the columns are laid out.
        Calcola_totali()

        For i = 0 To DataGrid2.Columns.Count - 1


            DataGrid2.Columns(i).ReadOnly = True
        Next
        ' When PosDgv2 holds a value, the earlier view is restored. The grid scrolls to PosStart2,
        ' the default selection on the first shown row and on row 0 is cleared, and row PosDgv2 is
        ' selected. Under On Error Resume Next, an index past the new row count is skipped.
        If Not IsNt(PosDgv2) Then

            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2

            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If
        Exit Sub
L1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class

' Rebuilds the general-ledger chart of accounts of the fixed project 10000001 from the gruppicoge
' classification table when Command13 is clicked. The handler is one long sequence of SQL
' statements and ADO recordset loops. They share the connection cn and two recordsets, rrcd0 and
' rrcd1, which each block opens and closes before the next block reuses them. Data flows from
' gruppicoge into bilanciomastri, tipi_di_conto, contititoli and conti; conti is then linked back
' to IdTipoConto and idtitolo, and orphaned or duplicated titles are pruned. When Id_SedeGlobale
' is above 1, most queries are narrowed to IDMacro 3 and IDGruppi matching 'C.IV.%.2', and new IDs
' embed the site number.
Imports VB = Microsoft.VisualBasic
Partial Friend Class Classificazione_coge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order matters here. Group IDs must exist before conti is matched on idgruppocoge, and
    ''' tipi_di_conto and contititoli must be filled before conti gets IdTipoConto and idtitolo. The
    ''' contititoli pruning comes last so it sees the final idtitolo links.
    ''' </summary>
    Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click

        Dim size As Integer
        Dim c As Double
        Dim Stringa10 As String
        Dim NumericoA As String

        Call GiveIdGruppo()

        ' Gives each group without an ID one derived from its autonumber and the site, e.g.
        ' idautonumber 42 at site 3 becomes 42003; the later joins on conti.idgruppocoge depend on
        ' these IDs.
        sql = "update gruppicoge set IDGruppo = idautonumber * 1000 + " & Id_SedeGlobale
        sql = sql & vbCrLf & " where IDGruppo is null or IDGruppo = 0"
        Call EseguiSqlComm(sql)

        ' Site 1 and sites above 1 use different formatting routines; the same split reappears
        ' below as the IDMacro 3 and 'C.IV.%.2' filter.
        If Id_SedeGlobale > 1 Then

            Call FormattaGCLocale()

        Else

            Call FormattaGC()

        End If
        If AbilitaOng() Then
        End If

        ' Each of these three updates copies a gruppicoge field into the matching project 10000001
        ' account only where the source is not null, so accounts keep their value when the group
        ' lacks that field.
        sql = "update conti set contoreport = (select BudgetItem from gruppicoge where idgruppo = conti.idgruppocoge) where idprogetto = 10000001 AND NOT (select BudgetItem from gruppicoge where idgruppo = conti.idgruppocoge) IS NULL"
        cn.Execute(sql)

        sql = "update conti set NomeConto = (select Dettagli from gruppicoge where idgruppo = conti.idgruppocoge) where idprogetto = 10000001 AND NOT (select Dettagli from gruppicoge where idgruppo = conti.idgruppocoge) IS NULL"
        cn.Execute(sql)

        sql = "update conti set Number = (select Number1 from gruppicoge where idgruppo = conti.idgruppocoge) where idprogetto = 10000001 AND NOT  (select Number1 from gruppicoge where idgruppo = conti.idgruppocoge) IS NULL"
        cn.Execute(sql)
        ' Once On Error Resume Next runs here, it stays in force for the rest of the handler and
        ' failing statements are skipped silently; for other client languages, errors are not
        ' suppressed until the BExcl step.
        If Id_LinguaClient = "IT" Then
            On Error Resume Next

            ' Fills the Italian dictionary text from Dettagli for GruppiCoge and Conti entries,
            ' matching on budgetitem and skipping null or empty details.
            sql = "update Dizionario set Italiano = (select Dettagli  from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem) "
            sql = sql & vbCrLf & " WHERE (dizionario.NomeTabella = N'GruppiCoge') "
            sql = sql & vbCrLf & " AND NOT (select Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem ) IS NULL"
            sql = sql & vbCrLf & " AND  (select Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem )> ''"
            cn.Execute(sql)

            sql = "update Dizionario set Italiano = (select  Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem ) "
            sql = sql & vbCrLf & " WHERE (dizionario.NomeTabella = 'Conti') "
            sql = sql & vbCrLf & " AND NOT (select Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem ) IS NULL"
            sql = sql & vbCrLf & " AND  (select Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem )> ''"
            cn.Execute(sql)
        End If


        ' Same two updates as the Italian branch, written into the Inglese column instead.
        If Id_LinguaClient = "EN" Then
            On Error Resume Next
            sql = "update Dizionario set Inglese = (select Dettagli  from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem) "
            sql = sql & vbCrLf & " WHERE (dizionario.NomeTabella = N'GruppiCoge') "
            sql = sql & vbCrLf & " AND NOT (select Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem ) IS NULL"
            sql = sql & vbCrLf & " AND  (select Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem )> ''"
            cn.Execute(sql)

            sql = "update Dizionario set Inglese = (select  Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem ) "
            sql = sql & vbCrLf & " WHERE (dizionario.NomeTabella = 'Conti') "
            sql = sql & vbCrLf & " AND NOT (select Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem ) IS NULL"
            sql = sql & vbCrLf & " AND  (select Dettagli from gruppicoge where dizionario.budgetitem = gruppicoge.BudgetItem )> ''"
            cn.Execute(sql)

        End If

        ' Falls back to the English text wherever the Italian one is null or empty, so a row with
        ' an English value always ends up with an Italian one.
        sql = "update Dizionario set Italiano = Inglese "
        sql = sql & vbCrLf & " WHERE Inglese > '' "
        sql = sql & vbCrLf & " AND (NOT Italiano > ''  or Italiano IS NULL)"
        cn.Execute(sql)

        ' NomeConto is refreshed again after the dictionary step, and descrizione gets the same
        ' Dettagli text under the same non-null guard.
        sql = "update conti set NomeConto = (select Dettagli from gruppicoge where idgruppo = conti.idgruppocoge) where idprogetto = 10000001 AND NOT  (select Dettagli from gruppicoge where idgruppo = conti.idgruppocoge) IS NULL"
        cn.Execute(sql)

        sql = "update conti set descrizione = (select Dettagli from gruppicoge where idgruppo = conti.idgruppocoge) where idprogetto = 10000001 AND NOT (select Dettagli from gruppicoge where idgruppo = conti.idgruppocoge) IS NULL"
        cn.Execute(sql)

        ' Removes each project 10000001 account whose IdGruppoCoge appears on more than one
        ' account of that project and that no partitadoppia row references; duplicated accounts
        ' that have postings are kept.
        sql = " DELETE"
        sql = sql & vbCrLf & " FROM            conti "
        sql = sql & vbCrLf & " WHERE (IdProgetto = 10000001) "
        sql = sql & vbCrLf & " AND  ((SELECT  COUNT(IdGruppoCoge) AS Expr1"
        sql = sql & vbCrLf & "                FROM conti AS C1"
        sql = sql & vbCrLf & "                     WHERE (IdGruppoCoge = conti .IdGruppoCoge) "
        sql = sql & vbCrLf & "                     AND (IdProgetto = conti .IdProgetto)) > 1) "
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & "           (SELECT IDConto"
        sql = sql & vbCrLf & "                 FROM partitadoppia"
        sql = sql & vbCrLf & "                 WHERE (IDConto = conti .IdConto)))"
        cn.Execute(sql)

        Dim L As Integer
        Dim Conto_lungo1 As Integer
        ' L is the width passed to FormatIntZero for each account's Number in the loop below.
        L = SConto_lungo()
        Conto_lungo1 = Conto_lungo()
        Stringa = ""
        For i = 0 To L - 1

            Stringa = Stringa & "0"

        Next

        sql = "SELECT     * From conti where idprogetto = 10000001 "
        With rrcd0
            ' Open arguments 1 and 2 are ADO's adOpenKeyset and adLockPessimistic, giving an
            ' updatable cursor; the same pair is used for the recordsets below.
            .Open(sql, cn, 1, 2)
            Do While Not .EOF
                ' Builds ContoReport as the category, a dot and the Number formatted at width L,
                ' then copies it into idchiave and NumeroConto so the three keys agree; rows with
                ' a null Number are left unchanged.
                If Not IsNt(rrcd0!Number.Value) Then

                    Stringa = FormatIntZero(rrcd0!Number.Value, L, "0")
                    rrcd0!Number.Value = rrcd0!Number.Value
                    rrcd0!ContoReport.Value = rrcd0!category.Value & "." & Stringa
                    rrcd0!idchiave.Value = rrcd0.Fields("Contoreport").Value
                    rrcd0!NumeroConto.Value = rrcd0.Fields("Contoreport").Value
                    rrcd0.Update()

                End If
                rrcd0.MoveNext()
            Loop

            .Close()
        End With

        ProgressBar1.Visible = True

        ' Selects each distinct Gruppi, category and IDMacro combination whose IDMacro and
        ' category pair has no bilanciomastri row yet. The test is evaluated before any insert, so
        ' two Gruppi sharing a category and IDMacro each produce a new row.
        sql = " SELECT "
        sql = sql & vbCrLf & " category, "
        sql = sql & vbCrLf & " Gruppi, "
        sql = sql & vbCrLf & " IDMacro"
        sql = sql & vbCrLf & " From gruppicoge"
        sql = sql & vbCrLf & " where     "
        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     TipoConto"
        sql = sql & vbCrLf & "               From bilanciomastri"
        sql = sql & vbCrLf & "               WHERE    bilanciomastri.IDMacro = gruppicoge.IDMacro and   bilanciomastri.TipoConto = gruppicoge.category))"
        If Id_SedeGlobale > 1 Then
            sql = sql & vbCrLf & " AND idmacro =3 AND (IDGruppi like 'C.IV.%.2')"
        End If
        sql = sql & vbCrLf & " GROUP BY Gruppi, category, IDMacro"
        sql = sql & vbCrLf & " ORDER BY IDMacro, category, Gruppi"

        ' The bilanciomastri table is opened whole so that rows can be appended with AddNew.
        rrcd1.Open("bilanciomastri", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        With rrcd0

            .Open(sql, cn, 1, 2)

            ' MoveLast makes the keyset cursor report RecordCount, which is at least 1 after the
            ' EOF check, so the division is never by zero. Each record advances the bar by Maximum
            ' / RecordCount, e.g. Maximum 100 and 8 records give steps of 12.5, and P restarts at
            ' 0 rather than pass Maximum. The same pattern repeats in each loop below.
            If .EOF = False Then
                ProgressBar1.Visible = True
                .MoveLast()
                PP = ProgressBar1.Maximum / .RecordCount
                P = 0
                .MoveFirst()
            End If

            Do While Not .EOF

                rrcd1.AddNew()
                rrcd1!Tipoconto.Value = rrcd0!Category.Value

                ' Descrizione takes at most the first 40 characters of Gruppi.
                If Len(rrcd0!gruppi.Value) > 40 Then

                    rrcd1!Descrizione.Value = VB.Left(rrcd0!gruppi.Value, 40)

                Else

                    rrcd1!Descrizione.Value = rrcd0!gruppi.Value

                End If

                rrcd1!IdMacro.Value = rrcd0!IdMacro.Value
                rrcd1.Update()

                If P + PP > (ProgressBar1.Maximum) Then
                    P = 0
                End If

                P = P + PP

                ProgressBar1.Value = P

                .MoveNext()
            Loop

            rrcd1.Close()
            .Close()
        End With

        ProgressBar1.Visible = False

        ProgressBar1.Visible = True

        ' Returns one row per group key; category and Number together form the account-type key
        ' built in the loop.
        sql = " SELECT "
        sql = sql & vbCrLf & " Sottogruppi, "
        sql = sql & vbCrLf & " category, "
        sql = sql & vbCrLf & " Number"
        sql = sql & vbCrLf & " From gruppicoge"
        If Id_SedeGlobale > 1 Then
            sql = sql & vbCrLf & " WHERE idmacro =3 AND (IDGruppi like 'C.IV.%.2')"
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " IDMacro, "
        sql = sql & vbCrLf & " idGruppi,"
        sql = sql & vbCrLf & " Sottogruppi, "
        sql = sql & vbCrLf & " category, "
        sql = sql & vbCrLf & " Number"


        With rrcd0

            .Open(sql, cn, 1, 2)
            If .EOF = False Then
                ProgressBar1.Visible = True
                .MoveLast()
                PP = ProgressBar1.Maximum / .RecordCount
                P = 0
                .MoveFirst()
            End If
            Do While Not .EOF
                Stringa10 = ""
                NumericoA = ""

                ' The key is the category, a dot and Number formatted with FormatIntZero at width
                ' Conto_lungo(). It is stored as the tipi_di_conto BudgetItem, which the
                ' IdTipoConto update later matches against conti.category.
                Stringa = !category.Value & "."

                NumericoA = !Number.Value

                Stringa = Stringa & FormatIntZero((NumericoA), Conto_lungo(), "0")

                'riempio la tabella dei tipi di conto che mi serve senz'altro per i conti del progetto coge che è generale.

                sql = "select * from tipi_di_conto"
                ' Quotes are doubled so the key can sit inside the SQL literal.
                sql = sql & vbCrLf & " where category = '" & Replace(Stringa, "'", "''") & "' and idfinanziatore =1"
                With rrcd1


                    .Open(sql, cn, 1, 2)


                    ' An existing row for this key and funder 1 is overwritten, otherwise a new
                    ' one is added, so running the handler again does not duplicate account types.
                    If .EOF Then

                        .AddNew()

                    End If
                    rrcd1!Tipoconto.Value = rrcd0!sottogruppi.Value


                    rrcd1!Category.Value = Stringa
                    rrcd1!BudgetItem.Value = Stringa
                    rrcd1!Number.Value = ""
                    rrcd1!IdFinanziatore.Value = 1
                    ' The key always contains the dot appended above, so InStr finds it. The Mid
                    ' branch passes F_IdMastro the text before the first dot, e.g. 'B.05' gives
                    ' 'B'.
                    If IsNt(InStr(1, Stringa, ".")) Then

                        rrcd1!Idmastro.Value = F_IdMastro(Stringa)

                    Else
                        rrcd1!Idmastro.Value = F_IdMastro(Mid(Stringa, 1, InStr(1, Stringa, ".") - 1))
                    End If


                    rrcd1.Update()

                    .Close()
                End With

                If P + PP > (ProgressBar1.Maximum) Then
                    P = 0
                End If

                P = P + PP

                ProgressBar1.Value = P

                .MoveNext()
            Loop
            .Close()
        End With

        ' New account types get site * 1000000 + autonumber, e.g. site 2 and autonumber 57 give
        ' 2000057; rows already numbered are untouched.
        sql = "update tipi_di_conto set idtipoconto=" & Id_SedeGlobale & " * 1000000 + idautonumber where idtipoconto=0 or idtipoconto is null"
        Call EseguiSqlComm(sql)

        ' There is no GROUP BY here, so group rows sharing a key reach the same contititoli row,
        ' and the last one read sets its values.
        sql = " SELECT "
        sql = sql & vbCrLf & " category, Gruppi,  Number, Sottogruppi"
        sql = sql & vbCrLf & " From gruppicoge"
        If Id_SedeGlobale > 1 Then
            sql = sql & vbCrLf & " WHERE idmacro =3 AND (IDGruppi like 'C.IV.%.2')"
        End If
        With rrcd0

            .Open(sql, cn, 1, 2)

            If .EOF = False Then
                ProgressBar1.Visible = True
                .MoveLast()
                PP = ProgressBar1.Maximum / .RecordCount
                P = 0
                .MoveFirst()
            End If
            Do While Not .EOF
                Stringa10 = ""
                NumericoA = ""

                Stringa = !category.Value & "."

                NumericoA = !Number.Value

                Stringa = Stringa & FormatIntZero((NumericoA), Conto_lungo(), "0")

                sql = "select * from contititoli"
                sql = sql & vbCrLf & " where BudgetItem = '" & Replace(Stringa, "'", "''") & "' and idprogetto = 10000001"
                With rrcd1


                    .Open(sql, cn, 1, 2)


                    If .EOF Then

                        .AddNew()

                    End If
                    ' t1 and Dt1 hold the category and its group, t2 and Dt2 the formatted number
                    ' and the subgroup; Titolo repeats Dt2.
                    rrcd1!t1.Value = rrcd0!Category.Value
                    rrcd1!Dt1.Value = rrcd0!Gruppi.Value
                    rrcd1!t2.Value = FormatIntZero((NumericoA), Conto_lungo(), "0")
                    rrcd1!Dt2.Value = rrcd0!Sottogruppi.Value
                    rrcd1!BudgetItem.Value = Stringa
                    rrcd1!Titolo.Value = rrcd1!Dt2.Value
                    rrcd1!IdProgetto.Value = 10000001
                    ' The first Update stores the row so its Id can be read. idtitolo is then Id *
                    ' 1000 + site, e.g. Id 15 at site 1 gives 15001, and the second Update saves
                    ' it.
                    rrcd1.Update()
                    rrcd1!idtitolo.Value = rrcd1!Id.Value * 1000 + Id_SedeGlobale
                    rrcd1.Update()

                    .Close()
                End With

                If P + PP > (ProgressBar1.Maximum) Then
                    P = 0
                End If

                P = P + PP

                ProgressBar1.Value = P

                .MoveNext()

            Loop

            .Close()
        End With

        ' Picks only groups that have no account yet in project 10000001, so existing accounts
        ' keep their values and only missing ones are created.
        sql = "Select "
        sql = sql & vbCrLf & " BudgetItem, "
        sql = sql & vbCrLf & " Dettagli, "
        sql = sql & vbCrLf & " IDGruppo, "
        sql = sql & vbCrLf & " Category, "
        sql = sql & vbCrLf & " number, "
        sql = sql & vbCrLf & " Number1,"
        sql = sql & vbCrLf & " IDMacro, "
        sql = sql & vbCrLf & " IdGruppi"
        sql = sql & vbCrLf & " From gruppicoge"
        sql = sql & vbCrLf & " where      "
        sql = sql & vbCrLf & " NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     idgruppocoge"
        sql = sql & vbCrLf & "               From Conti"
        sql = sql & vbCrLf & "               WHERE  conti.idprogetto=10000001 and conti.idgruppocoge = gruppicoge.idgruppo )"
        If Id_SedeGlobale > 1 Then
            sql = sql & vbCrLf & " AND idmacro =3 AND (IDGruppi like 'C.IV.%.2')"
        End If
        With rrcd1
            .Open("conti", cn, 1, 2)
            With rrcd0

                .Open(sql, cn, 1, 2)

                If .EOF = False Then
                    ProgressBar1.Visible = True
                    .MoveLast()
                    PP = ProgressBar1.Maximum / .RecordCount
                    P = 0
                    .MoveFirst()
                End If

                Do While Not .EOF

                    rrcd1.AddNew()
                    rrcd1!NumeroConto.Value = rrcd0!BudgetItem.Value
                    rrcd1!Nomeconto.Value = rrcd0!Dettagli.Value
                    rrcd1!Descrizione.Value = rrcd0!Dettagli.Value
                    rrcd1!ContoReport.Value = rrcd0!BudgetItem.Value
                    rrcd1!idprogetto.Value = 10000001
                    rrcd1!IdGruppoCoge.Value = rrcd0!IdGruppo.Value
                    rrcd1!idchiave.Value = rrcd0!BudgetItem.Value
                    ' A trailing run of two, three or four zeros after a dot is collapsed to '.0',
                    ' e.g. 'B.3.000' becomes 'B.3.0'. At most one of the three tests can match,
                    ' since each needs the dot at an exact position.
                    If VB.Right(rrcd1!idchiave.Value, 5) = ".0000" Then
                        rrcd1!idchiave.Value = Mid(rrcd1!idchiave.Value, 1, Len(rrcd1!idchiave.Value) - 5) & ".0"
                    End If
                    If VB.Right(rrcd1!idchiave.Value, 4) = ".000" Then
                        rrcd1!idchiave.Value = Mid(rrcd1!idchiave.Value, 1, Len(rrcd1!idchiave.Value) - 4) & ".0"
                    End If

                    If VB.Right(rrcd1!idchiave.Value, 3) = ".00" Then
                        rrcd1!idchiave.Value = Mid(rrcd1!idchiave.Value, 1, Len(rrcd1!idchiave.Value) - 3) & ".0"
                    End If

                    ' Category is the BudgetItem cut to Mastro_lungo + Conto_lungo + 1 characters,
                    ' e.g. lengths 1 and 2 turn 'B.05.003' into 'B.05'. This is the form that
                    ' tipi_di_conto and contititoli BudgetItem are matched against below.
                    size = CInt(Mastro_lungo() + Conto_lungo() + 2)
                    rrcd1!Category.Value = VB.Left(rrcd0.Fields("budgetitem").Value, size - 1)
                    c = rrcd0!Number1.Value
                    ' Number is Number1 formatted with FormatIntZero at width SConto_lungo().
                    Stringa = FormatIntZero((c), SConto_lungo(), "0")
                    rrcd1!Number.Value = Stringa
                    ' IdMacro is stored as Idmastro, which the site filter on the idtitolo update
                    ' below tests.
                    rrcd1!Idmastro.Value = rrcd0!IdMacro.Value
                    rrcd1!IdGruppi.Value = rrcd0!IdGruppi.Value

                    rrcd1.Update()

                    If P + PP > (ProgressBar1.Maximum) Then
                        P = 0
                    End If

                    P = P + PP

                    ProgressBar1.Value = P

                    .MoveNext()

                Loop

                rrcd1.Close()
                .Close()
            End With
        End With
        ProgressBar1.Visible = False
        '    aggiorno il contatore  IdConto di tabella contacontocoge
        GiveIdConto()
        ' Id_Progetto and Id_linea_finanziatore are set to the coge project and funder 1 only
        ' around the Aggiorna_piano_dei_conti call, and both are reset to 0 after it.
        Id_Progetto = 10000001

        ' Links every project account to the highest IdTipoConto whose BudgetItem equals the
        ' account's category for funder 1. There is no not-null guard, so an account with no
        ' matching type gets null.
        sql = " Update  conti set IdTipoConto = "
        sql = sql & vbCrLf & "(select Max(IdTipoConto) as Massimo from tipi_di_conto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " budgetitem = conti.category and idfinanziatore = 1) Where idprogetto = 10000001"

        cn.Execute(sql)

        ' Empties ongconti entirely, with no filter.
        sql = "delete from ongconti "
        Call EseguiSqlComm(sql)
        ProgressBar1.Visible = False

        Id_linea_finanziatore = 1


        Call Aggiorna_piano_dei_conti()

        Id_linea_finanziatore = 0

        Id_Progetto = 0

        ' Only accounts still without an idtitolo are linked, to the highest idtitolo among the
        ' project's titles whose BudgetItem equals the account category; at sites above 1, only
        ' IDMacro 3 'C.IV.%.2' accounts are touched.
        sql = "update conti set idtitolo = (select Max(idtitolo) from contititoli where idprogetto = conti.idprogetto and budgetitem = conti.category) "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " idtitolo is null"
        sql = sql & vbCrLf & " and idprogetto = 10000001 "
        If Id_SedeGlobale > 1 Then
            sql = sql & vbCrLf & " and idmastro =3 AND (IDGruppi like 'C.IV.%.2')"

        End If

        sql = sql & vbCrLf & " and not (select max(idtitolo) from contititoli where idprogetto = conti.idprogetto and budgetitem = conti.category) IS NULL"
        cn.Execute(sql)

        On Error Resume Next
        ' Sets missing BExcl flags to 0.
        sql = "Update      gruppicoge set  BExcl =0 where BExcl is null"
        cn.Execute(sql)

        ' Drops project titles that no project account points to.
        sql = " DELETE FROM Contititoli"
        sql = sql & vbCrLf & " WHERE NOT EXISTS (SELECT  IdTitolo from conti CT where IdTitolo = contiTitoli.IdTitolo and IdProgetto = 10000001)"
        sql = sql & vbCrLf & " AND IdProgetto = 10000001"
        cn.Execute(sql)

        ' Among titles whose IdTitolo occurs more than once across the whole table, the
        ' unreferenced copy with the highest ID in its project is deleted first; the next
        ' statement then removes every remaining unreferenced duplicate.
        sql = " DELETE FROM Contititoli"
        sql = sql & vbCrLf & " WHERE (SELECT Count(IdTitolo) from contiTitoli CT where IdTitolo = contiTitoli.IdTitolo) > 1"
        sql = sql & vbCrLf & " AND Not Exists (SELECT IdTitolo from Conti where idTitolo=contititoli.IdTitolo and IdProgetto=contiTitoli.IdProgetto)"
        sql = sql & vbCrLf & " AND Id = (SELECT Max(ID) from ContiTitoli TC where idTitolo=contititoli.IdTitolo and IdProgetto=contiTitoli.IdProgetto)"
        cn.Execute(sql)

        sql = " DELETE FROM Contititoli"
        sql = sql & vbCrLf & " WHERE (SELECT Count(IdTitolo) from contiTitoli CT where IdTitolo = contiTitoli.IdTitolo) > 1"
        sql = sql & vbCrLf & " AND Not Exists (SELECT IdTitolo from Conti where idTitolo=contititoli.IdTitolo and IdProgetto=contiTitoli.IdProgetto)"
        cn.Execute(sql)

        ' Closes the form once the rebuild has finished.
        Me.Close()

        Exit Sub
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Class

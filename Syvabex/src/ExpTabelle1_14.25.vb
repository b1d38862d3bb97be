' Copies the chart-of-accounts rows of project 10000001, and the branch links that go with them,
' out of the source database. The copy is limited to what the exported branch needs when such
' links exist. EsportaConti first builds one set-based INSERT…SELECT into Nome_Database and hands
' it to CreaEseguiSpExport. It then opens its own connection to CoGeDatiLoco and runs several
' passes, each driven by a lookup table of account ids, that copy missing Conti rows one at a
' time. The last pass also copies the contidipendenze links for the branch. The work runs through
' variables shared with the rest of the module (cn, rrcd0, rrcd1, rrcd20, Stringa, Ssql, sql,
' Passi, Passo_attuale), and the export flags read at call time shape every filter.
Imports ADODB

Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Nome_Database names the database that receives the set-based INSERT, and C_Sede is the
    ''' branch being exported. Both are passed ByRef but are only read here. C_Sede is concatenated
    ''' straight into every SQL text below, so the SQL sees its text form. Errors are routed to
    ''' Err_, which shows the message and resumes with the following statement, so one failing step
    ''' does not stop the remaining passes.
    ''' </summary>
    Public Sub EsportaConti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        'devono esportare solo i conti delle sedi esportate ovvero quelli necessari alle dipendenze assegnate
        Dim cnd0 As ADODB.Connection
        ' SqlDip holds the per-row lookup of the final pass, which checks whether a
        ' contidipendenze link already exists in CoGeDatiLoco before one is added.
        Dim SqlDip As String
        ' From here on any runtime error jumps to Err_. The handler is briefly switched to Resume
        ' Next around the recordset close below and then restored.
        On Error GoTo Err_
        'creo la stringa delle dipendenze delle sedi esportate
        Stringa = "select idconto from contidipendenze where ("
        ' Branch 1 always qualifies together with C_Sede, so accounts linked to branch 1 are
        ' exported for every branch.
        Stringa = Stringa & " idsede = 1 or idsede = " & C_Sede
        ' By operator precedence this reads (ExportBranch) And (CondividiSedi = True). When both
        ' hold, the text StringaSedeExport returns for the iddipendenza column is appended on a
        ' new line inside the group.
        If ExportBranch And CondividiSedi = True Then
            Stringa = Stringa & vbCrLf & StringaSedeExport("contidipendenze", "iddipendenza", C_Sede)
        End If
        If ExportBranch And CondividiSedi = True Then
            Stringa = Stringa & vbCrLf & StringaSedeExport("contidipendenze", "idsede", C_Sede)
        End If
        If ExportArea Then Stringa = Stringa & vbCrLf & StringaSedeExportAreaGeo("contidipendenze", "iddipendenza")
        If ExportArea Then Stringa = Stringa & vbCrLf & StringaSedeExportAreaGeo("contidipendenze", "idsede")

        ' The probe reads Conti through cn, correlated on idconto. It returns the project 10000001
        ' accounts that have at least one qualifying link. For example, C_Sede = 5 with all flags
        ' off gives "... exists ( select idconto from contidipendenze where ( idsede = 1 or idsede
        ' = 5) and idconto = conti.idconto)".
        sql = "Select * from Conti Where idprogetto=10000001 and exists ( " & Stringa & ") and idconto = conti.idconto)"
        ' rrcd0 may be open or closed when this routine starts. Only the Close is allowed to fail
        ' silently, and the normal handler is re-armed on the next line.
        On Error Resume Next
        rrcd0.Close()
        On Error GoTo Err_
        ' The probe's rows are never read. It only decides which of the two INSERT statements
        ' below is built.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' If some project account has a qualifying link, only linked accounts are exported.
        ' Otherwise the else branch copies every project 10000001 account missing from the target.
        ' For example, when no contidipendenze row points to branch 1 or C_Sede, the whole project
        ' chart is copied.
        If Not rrcd0.EOF Then
            rrcd0.Close()
            ' The handler is re-armed and Err is cleared, so a leftover error number from the
            ' ignored Close cannot be mistaken for a later failure.
            On Error GoTo Err_
            Err.Clear()
            Ssql = ""
            ' The INSERT column list and the SELECT list are matched by position. A column added
            ' to one must be added at the same place in the other, and in the GROUP BY of this
            ' branch.
            Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[conti] ("
            Ssql = Ssql & vbCrLf & "IdConto"
            Ssql = Ssql & vbCrLf & " ,NumeroConto"
            Ssql = Ssql & vbCrLf & " ,NomeConto"
            Ssql = Ssql & vbCrLf & " ,IDTipoConto"
            Ssql = Ssql & vbCrLf & " ,ContoReport"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,IdGruppoCoge"
            Ssql = Ssql & vbCrLf & " ,IdChiave"
            Ssql = Ssql & vbCrLf & " ,category"
            Ssql = Ssql & vbCrLf & " ,Number"
            Ssql = Ssql & vbCrLf & " ,Descrizione"
            Ssql = Ssql & vbCrLf & " ,IdSede" ' correzione
            Ssql = Ssql & vbCrLf & " ,IdMastro"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,idgruppi"
            Ssql = Ssql & vbCrLf & " ,Seleziona"
            Ssql = Ssql & vbCrLf & " ,FirstBudget"
            Ssql = Ssql & vbCrLf & " ,Revisions"
            Ssql = Ssql & vbCrLf & " ,IdTitolo"
            Ssql = Ssql & vbCrLf & " ,UnMisura"
            Ssql = Ssql & vbCrLf & " ,Quant"
            Ssql = Ssql & vbCrLf & " ,Price "
            Ssql = Ssql & vbCrLf & " , IdAreaBil"
            Ssql = Ssql & vbCrLf & " , IdQuadro "
            Ssql = Ssql & vbCrLf & " , IdAreaEts "
            Ssql = Ssql & vbCrLf & " , IdGruppiEts "
            Ssql = Ssql & vbCrLf & " , IdBilETS"
            Ssql = Ssql & vbCrLf & " , IdEcon  "
            Ssql = Ssql & vbCrLf & " )"
            Ssql = Ssql & vbCrLf & " SELECT "
            Ssql = Ssql & vbCrLf & "C.IdConto"
            Ssql = Ssql & vbCrLf & " , C.NumeroConto"
            Ssql = Ssql & vbCrLf & " , C.NomeConto"
            Ssql = Ssql & vbCrLf & " , C.IDTipoConto"
            Ssql = Ssql & vbCrLf & " , C.ContoReport"
            Ssql = Ssql & vbCrLf & " , C.IdProgetto"
            Ssql = Ssql & vbCrLf & " , C.IdGruppoCoge"
            Ssql = Ssql & vbCrLf & " , C.IdChiave"
            Ssql = Ssql & vbCrLf & " , C.category"
            Ssql = Ssql & vbCrLf & " , C.Number"
            Ssql = Ssql & vbCrLf & " , C.Descrizione"
            Ssql = Ssql & vbCrLf & " , C.IdSede" ' correzione
            Ssql = Ssql & vbCrLf & " , C.IdMastro"
            Ssql = Ssql & vbCrLf & " , C.ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " , C.idSedeLocale"
            Ssql = Ssql & vbCrLf & " , C.idgruppi"
            ' Seleziona is not copied: each inserted row gets the constant 0. Being a constant, it
            ' is the one selected value left out of the GROUP BY.
            Ssql = Ssql & vbCrLf & " , 0" '0 as Seleziona
            Ssql = Ssql & vbCrLf & " , C.FirstBudget"
            Ssql = Ssql & vbCrLf & " , C.Revisions"
            Ssql = Ssql & vbCrLf & " , C.IdTitolo"
            Ssql = Ssql & vbCrLf & " , C.UnMisura"
            Ssql = Ssql & vbCrLf & " , C.Quant"
            Ssql = Ssql & vbCrLf & " , C.Price "
            Ssql = Ssql & vbCrLf & " , C.idAreaBil"
            Ssql = Ssql & vbCrLf & " , C.IdQuadro "
            Ssql = Ssql & vbCrLf & " , C.IdAreaEts "
            Ssql = Ssql & vbCrLf & " , C.IdGruppiEts "
            Ssql = Ssql & vbCrLf & " , C.IdBilETS"
            Ssql = Ssql & vbCrLf & " , C.IdEcon  "
            ' Rows are read from Nome_Db and written to Nome_Database. The inner join can return
            ' one row per link of the same account, and the GROUP BY below folds these back into
            ' one.
            Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[conti] C"
            Ssql = Ssql & vbCrLf & " INNER JOIN  [" & Nome_Db & "].[dbo].[contidipendenze] CCC ON CCC.idconto =C.idconto"
            ' The finished predicate reads WHERE (( CCC.IdSede = C_Sede OR CCC.IdSede = 1)
            ' [country clause]) and not exists (...). This keeps the optional country OR inside
            ' the outer group, so it cannot bypass the not-exists test.
            Ssql = Ssql & vbCrLf & " WHERE (( CCC.IdSede = " & C_Sede
            Ssql = Ssql & vbCrLf & " OR CCC.IdSede = 1)"

            ' With ExportCountry, a link also qualifies when its IdSede is a sede in elencosedi
            ' whose IdStato equals Id_Stato. Stringa is reused here because the probe text built
            ' earlier is no longer needed.
            If ExportCountry Then
                Stringa = " OR exists (Select IdSede FROM [" & Nome_Db & "].[dbo].[elencosedi] A"
                Stringa = Stringa & vbCrLf & " where  "
                Stringa = Stringa & vbCrLf & " (A.IdStato = " & Id_Stato & ") "
                Stringa = Stringa & vbCrLf & "AND (ccc.IdSede = A.idsede)"
                Stringa = Stringa & vbCrLf & ")"
                Ssql = Ssql & Stringa
            End If
            ' The not-exists test skips accounts already present in the target by IdConto, so
            ' running the export again adds only the accounts still missing.
            Ssql = Ssql & vbCrLf & ") and not exists (SELECT IDCONTO from [" & Nome_Database & "].[dbo].[conti]"
            Ssql = Ssql & vbCrLf & "  where idconto = C.idconto)"
            ' Grouping on every selected column except the constant leaves a single row per
            ' account. For example, an account linked to both branch 1 and branch 5 joins twice
            ' and is inserted once.
            Ssql = Ssql & vbCrLf & " GROUP BY"
            Ssql = Ssql & vbCrLf & "C.IdConto"
            Ssql = Ssql & vbCrLf & " , C.NumeroConto"
            Ssql = Ssql & vbCrLf & " , C.NomeConto"
            Ssql = Ssql & vbCrLf & " , C.IDTipoConto"
            Ssql = Ssql & vbCrLf & " , C.ContoReport"
            Ssql = Ssql & vbCrLf & " , C.IdProgetto"
            Ssql = Ssql & vbCrLf & " , C.IdGruppoCoge"
            Ssql = Ssql & vbCrLf & " , C.IdChiave"
            Ssql = Ssql & vbCrLf & " , C.category"
            Ssql = Ssql & vbCrLf & " , C.Number"
            Ssql = Ssql & vbCrLf & " , C.Descrizione"
            Ssql = Ssql & vbCrLf & " , C.IdSede" ' correzione
            Ssql = Ssql & vbCrLf & " , C.IdMastro"
            Ssql = Ssql & vbCrLf & " , C.ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " , C.idSedeLocale"
            Ssql = Ssql & vbCrLf & " , C.idgruppi"

            Ssql = Ssql & vbCrLf & " , C.FirstBudget"
            Ssql = Ssql & vbCrLf & " , C.Revisions"
            Ssql = Ssql & vbCrLf & " , C.IdTitolo"
            Ssql = Ssql & vbCrLf & " , C.UnMisura"
            Ssql = Ssql & vbCrLf & " , C.Quant"
            Ssql = Ssql & vbCrLf & " , C.Price "
            Ssql = Ssql & vbCrLf & " , C.idAreaBil"
            Ssql = Ssql & vbCrLf & " , C.IdQuadro "
            Ssql = Ssql & vbCrLf & " , C.IdAreaEts "
            Ssql = Ssql & vbCrLf & " , C.IdGruppiEts "
            Ssql = Ssql & vbCrLf & " , C.IdBilETS"
            Ssql = Ssql & vbCrLf & " , C.IdEcon  "
            ' HAVING on the grouped IdProgetto column applies the project filter here, since this
            ' branch has no WHERE test on the project.
            Ssql = Ssql & vbCrLf & " HAVING  C.idprogetto=10000001 "
            ' The finished text goes to CreaEseguiSpExport. A failure there is reported through
            ' Err_, and the row-by-row passes still run.
            CreaEseguiSpExport(Ssql)
        Else
            ' Unfiltered variant: every project 10000001 account of Nome_Db that is not yet in
            ' Nome_Database is copied, with no join and therefore no grouping.
            rrcd0.Close()
            On Error GoTo Err_
            Err.Clear()
            Ssql = ""
            Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[conti] ("
            Ssql = Ssql & vbCrLf & "IdConto"
            Ssql = Ssql & vbCrLf & " ,NumeroConto"
            Ssql = Ssql & vbCrLf & " ,NomeConto"
            Ssql = Ssql & vbCrLf & " ,IDTipoConto"
            Ssql = Ssql & vbCrLf & " ,ContoReport"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,IdGruppoCoge"
            Ssql = Ssql & vbCrLf & " ,IdChiave"
            Ssql = Ssql & vbCrLf & " ,category"
            Ssql = Ssql & vbCrLf & " ,Number"
            Ssql = Ssql & vbCrLf & " ,Descrizione"
            Ssql = Ssql & vbCrLf & " ,IdSede" ' correzione
            Ssql = Ssql & vbCrLf & " ,IdMastro"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,idgruppi"
            Ssql = Ssql & vbCrLf & " ,Seleziona"
            Ssql = Ssql & vbCrLf & " ,FirstBudget"
            Ssql = Ssql & vbCrLf & " ,Revisions"
            Ssql = Ssql & vbCrLf & " ,IdTitolo"
            Ssql = Ssql & vbCrLf & " ,UnMisura"
            Ssql = Ssql & vbCrLf & " ,Quant"
            Ssql = Ssql & vbCrLf & " ,Price "
            Ssql = Ssql & vbCrLf & " , IdAreaBil"
            Ssql = Ssql & vbCrLf & " , IdQuadro "
            Ssql = Ssql & vbCrLf & " , IdAreaEts "
            Ssql = Ssql & vbCrLf & " , IdGruppiEts "
            Ssql = Ssql & vbCrLf & " , IdBilETS"
            Ssql = Ssql & vbCrLf & " , IdEcon  "
            Ssql = Ssql & vbCrLf & " )"
            Ssql = Ssql & vbCrLf & " SELECT "
            Ssql = Ssql & vbCrLf & "IdConto"
            Ssql = Ssql & vbCrLf & " ,NumeroConto"
            Ssql = Ssql & vbCrLf & " ,NomeConto"
            Ssql = Ssql & vbCrLf & " ,IDTipoConto"
            Ssql = Ssql & vbCrLf & " ,ContoReport"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,IdGruppoCoge"
            Ssql = Ssql & vbCrLf & " ,IdChiave"
            Ssql = Ssql & vbCrLf & " ,category"
            Ssql = Ssql & vbCrLf & " ,Number"
            Ssql = Ssql & vbCrLf & " ,Descrizione"
            Ssql = Ssql & vbCrLf & " ,IdSede" ' correzione
            Ssql = Ssql & vbCrLf & " ,IdMastro"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,idgruppi"
            ' As in the filtered branch, Seleziona is written as 0 instead of being copied.
            Ssql = Ssql & vbCrLf & " ,0" '0 as Seleziona
            Ssql = Ssql & vbCrLf & " ,FirstBudget"
            Ssql = Ssql & vbCrLf & " ,Revisions"
            Ssql = Ssql & vbCrLf & " ,IdTitolo"
            Ssql = Ssql & vbCrLf & " ,UnMisura"
            Ssql = Ssql & vbCrLf & " ,Quant"
            Ssql = Ssql & vbCrLf & " ,Price "
            Ssql = Ssql & vbCrLf & " , IdAreaBil"
            Ssql = Ssql & vbCrLf & " , IdQuadro "
            Ssql = Ssql & vbCrLf & " , IdAreaEts "
            Ssql = Ssql & vbCrLf & " , IdGruppiEts "
            Ssql = Ssql & vbCrLf & " , IdBilETS"
            Ssql = Ssql & vbCrLf & " , IdEcon  "
            ' This variant gives the source table no alias, so the correlated subquery below names
            ' the outer table by its full three-part name.
            Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[conti]"
            Ssql = Ssql & vbCrLf & " Where idprogetto=10000001 "
            Ssql = Ssql & vbCrLf & " and not exists (SELECT IDCONTO from [" & Nome_Database & "].[dbo].[conti]"
            ' A Conti table inside Nome_Database takes precedence for an unqualified name in the
            ' subquery, so the full name is what ties this test to the outer row of Nome_Db.
            Ssql = Ssql & vbCrLf & "  where idconto = [" & Nome_Db & "].[dbo].[conti].idconto)"
            CreaEseguiSpExport(Ssql)
        End If
        'sottoconti
        cnd0 = New ADODB.Connection
        ' cnd0 is a separate connection to the CoGeDatiLoco database built on ConnServer. Every
        ' pass below writes through it, and it is closed only at the end. The user and password
        ' arguments are empty, so the login comes from the connection string.
        cnd0.Open(ConnServer & "database=CoGeDatiLoco", "", "")

        ' First pass: each account listed in tabellacontiutili, read through cn, is copied into
        ' CoGeDatiLoco if it is missing there.
        sql = "SELECT idconto from tabellacontiutili "
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd20.EOF Then
            ' Moving to the last row makes the keyset cursor count all rows before RecordCount is
            ' read. MoveFirst then rewinds for the loop.
            rrcd20.MoveLast()
            Passo_attuale = 0
            ' Progress is set up only when the Creadblocale form is loaded. Otherwise Passi keeps
            ' whatever value it already had, and the updates below are skipped anyway.
            If IsLd("creadblocale") Then
                Creadblocale.ProgressBar1.Value = 0

                Passi = rrcd20.RecordCount
                ' With a single row the bar is set to 50 and Passi stays 1. With more rows, Passi
                ' becomes the increment per row, for example Maximum 100 and 4 rows gives 25.
                If Passi = 1 Then
                    Creadblocale.ProgressBar1.Value = 50
                Else
                    Passi = Creadblocale.ProgressBar1.Maximum / Passi
                End If
            End If

            rrcd20.MoveFirst()
            Do While Not rrcd20.EOF
                ' Rows where IsNt(IdConto) is true copy nothing, but they still advance the
                ' progress bar and the cursor below.
                If Not IsNt(rrcd20!IdConto) Then
                    ' The same SQL text is run against the source (cn) and the local copy (cnd0),
                    ' so both recordsets refer to the same idconto.
                    sql = "Select * from Conti Where idconto = " & rrcd20!IdConto
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd1.Open(sql, cnd0, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' A row is added only when the local table lacks the account and the source
                    ' has it. Accounts already present locally are never updated.
                    If rrcd1.EOF And Not rrcd0.EOF Then
                        With rrcd1
                            ' AddNew followed by Update on the keyset, pessimistic recordset
                            ' writes one new Conti row into CoGeDatiLoco. All mandatory columns
                            ' are copied as they are, and Seleziona is reset to 0.
                            .AddNew()
                            !idconto = rrcd0!idconto
                            !NumeroConto = rrcd0!NumeroConto
                            !NomeConto = rrcd0!NomeConto
                            !IDTipoConto = rrcd0!IDTipoConto
                            !ContoReport = rrcd0!ContoReport
                            !idprogetto = rrcd0!idprogetto
                            !IdGruppoCoge = rrcd0!IdGruppoCoge
                            !idchiave = rrcd0!idchiave
                            !category = rrcd0!category
                            !Number = rrcd0!Number
                            !Descrizione = rrcd0!Descrizione
                            !idsede = rrcd0!idsede
                            !Idmastro = rrcd0!Idmastro
                            !ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                            !idsedelocale = rrcd0!idsedelocale
                            !idgruppi = rrcd0!idgruppi
                            !FirstBudget = rrcd0!FirstBudget
                            !Revisions = rrcd0!Revisions
                            !IdTitolo = rrcd0!IdTitolo
                            !Seleziona = 0
                            !IdTitolo = rrcd0!IdTitolo
                            ' Each of these columns is assigned only when the source value is not
                            ' DBNull. Otherwise the new local row keeps whatever the database
                            ' gives an unassigned column.
                            If Not IsDBNull(rrcd0!UnMisura) Then !UnMisura = rrcd0!UnMisura
                            If Not IsDBNull(rrcd0!Quant) Then !Quant = rrcd0!Quant
                            If Not IsDBNull(rrcd0!Price) Then !Price = rrcd0!Price
                            If Not IsDBNull(rrcd0!IdAreaBil) Then !IdAreaBil = rrcd0!IdAreaBil
                            If Not IsDBNull(rrcd0!IdQuadro) Then !IdQuadro = rrcd0!IdQuadro
                            If Not IsDBNull(rrcd0!IdAreaEts) Then !IdAreaEts = rrcd0!IdAreaEts
                            If Not IsDBNull(rrcd0!IdGruppiEts) Then !IdGruppiEts = rrcd0!IdGruppiEts
                            If Not IsDBNull(rrcd0!IdBilETS) Then !IdBilETS = rrcd0!IdBilETS
                            If Not IsDBNull(rrcd0!IdEcon) Then !IdEcon = rrcd0!IdEcon
                            .Update()
                        End With
                    End If
                    ' Both recordsets are closed on every row, because the next row reopens them
                    ' with a different statement.
                    rrcd1.Close()
                    rrcd0.Close()
                End If

                If IsLd("creadblocale") Then
                    ' The bar wraps instead of overflowing. With Maximum 100 and Passi 25 the
                    ' values go 25, 50, 75, then 75 + 25 = 100 is not below Maximum, so the next
                    ' value is 0.
                    If Passo_attuale + Passi < Creadblocale.ProgressBar1.Maximum Then
                        Passo_attuale = Passo_attuale + Passi
                    Else
                        Passo_attuale = 0
                    End If
                    Creadblocale.ProgressBar1.Value = Passo_attuale
                End If
                rrcd20.MoveNext()
            Loop

        End If
        ' rrcd20 is closed before the next pass reopens it with a new statement.
        rrcd20.Close()

        ' QUI NON c'e NIENTE
        sql = "SELECT idconto from BustePagaLocoLocalCharges where idstato = " & F_StatoSede(C_Sede)
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd20.EOF Then
            ' Same count-then-rewind sequence as in the first pass, with progress restarting at 0.
            rrcd20.MoveLast()
            Passo_attuale = 0
            If IsLd("creadblocale") Then
                Creadblocale.ProgressBar1.Value = 0

                Passi = rrcd20.RecordCount
                If Passi = 1 Then
                    Creadblocale.ProgressBar1.Value = 50
                Else
                    Passi = Creadblocale.ProgressBar1.Maximum / Passi
                End If
            End If

            rrcd20.MoveFirst()
            Do While Not rrcd20.EOF
                If Not IsNt(rrcd20!IdConto) Then
                    sql = "Select * from Conti Where idconto = " & rrcd20!IdConto
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd1.Open(sql, cnd0, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' The copy rule is the same as in the first pass: insert only when the account
                    ' is missing locally and present in the source.
                    If rrcd1.EOF And Not rrcd0.EOF Then
                        With rrcd1
                            .AddNew()
                            !idconto = rrcd0!idconto
                            !NumeroConto = rrcd0!NumeroConto
                            !NomeConto = rrcd0!NomeConto
                            !IDTipoConto = rrcd0!IDTipoConto
                            !ContoReport = rrcd0!ContoReport
                            !idprogetto = rrcd0!idprogetto
                            !IdGruppoCoge = rrcd0!IdGruppoCoge
                            !idchiave = rrcd0!idchiave
                            !category = rrcd0!category
                            !Number = rrcd0!Number
                            !Descrizione = rrcd0!Descrizione
                            !idsede = rrcd0!idsede
                            !Idmastro = rrcd0!Idmastro
                            !ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                            !idsedelocale = rrcd0!idsedelocale
                            !idgruppi = rrcd0!idgruppi
                            !IdTitolo = rrcd0!IdTitolo
                            !FirstBudget = rrcd0!FirstBudget
                            !Revisions = rrcd0!Revisions
                            !Seleziona = 0

                            ' Null columns are skipped here exactly as in the first pass.
                            If Not IsDBNull(rrcd0!UnMisura) Then !UnMisura = rrcd0!UnMisura
                            If Not IsDBNull(rrcd0!Quant) Then !Quant = rrcd0!Quant
                            If Not IsDBNull(rrcd0!Price) Then !Price = rrcd0!Price
                            If Not IsDBNull(rrcd0!IdAreaBil) Then !IdAreaBil = rrcd0!IdAreaBil
                            If Not IsDBNull(rrcd0!IdQuadro) Then !IdQuadro = rrcd0!IdQuadro
                            If Not IsDBNull(rrcd0!IdAreaEts) Then !IdAreaEts = rrcd0!IdAreaEts
                            If Not IsDBNull(rrcd0!IdGruppiEts) Then !IdGruppiEts = rrcd0!IdGruppiEts
                            If Not IsDBNull(rrcd0!IdBilETS) Then !IdBilETS = rrcd0!IdBilETS
                            If Not IsDBNull(rrcd0!IdEcon) Then !IdEcon = rrcd0!IdEcon
                            .Update()
                        End With
                    End If
                    rrcd1.Close()
                    rrcd0.Close()
                End If

                If IsLd("creadblocale") Then
                    If Passo_attuale + Passi < Creadblocale.ProgressBar1.Maximum Then
                        Passo_attuale = Passo_attuale + Passi
                    Else
                        Passo_attuale = 0
                    End If
                    ' Same wrapping progress step as the first pass.
                    Creadblocale.ProgressBar1.Value = Passo_attuale
                End If
                rrcd20.MoveNext()
            Loop
        End If
        rrcd20.Close()

        ' Third pass over tabellacontiutili. Accounts the first pass copied now exist locally, so
        ' the rrcd1.EOF test skips them and only accounts still missing are added.
        sql = "SELECT idconto from tabellacontiutili "
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            Passo_attuale = 0
            If IsLd("creadblocale") Then
                Creadblocale.ProgressBar1.Value = 0

                Passi = rrcd20.RecordCount
                If Passi = 1 Then
                    Creadblocale.ProgressBar1.Value = 50
                Else
                    Passi = Creadblocale.ProgressBar1.Maximum / Passi
                End If
            End If

            rrcd20.MoveFirst()
            Do While Not rrcd20.EOF
                If Not IsNt(rrcd20!IdConto) Then
                    sql = "Select * from Conti Where idconto = " & rrcd20!IdConto
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd1.Open(sql, cnd0, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF And Not rrcd0.EOF Then
                        With rrcd1
                            .AddNew()
                            !idconto = rrcd0!idconto
                            !NumeroConto = rrcd0!NumeroConto
                            !NomeConto = rrcd0!NomeConto
                            !IDTipoConto = rrcd0!IDTipoConto
                            !ContoReport = rrcd0!ContoReport
                            !idprogetto = rrcd0!idprogetto
                            !IdGruppoCoge = rrcd0!IdGruppoCoge
                            !idchiave = rrcd0!idchiave
                            !category = rrcd0!category
                            !Number = rrcd0!Number
                            !Descrizione = rrcd0!Descrizione
                            !idsede = rrcd0!idsede
                            !Idmastro = rrcd0!Idmastro
                            !ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                            !idsedelocale = rrcd0!idsedelocale
                            !idgruppi = rrcd0!idgruppi
                            !IdTitolo = rrcd0!IdTitolo
                            !FirstBudget = rrcd0!FirstBudget
                            !Revisions = rrcd0!Revisions
                            !Seleziona = 0
                            ' The nullable columns are assigned in a different order here, with
                            ' the same rule of skipping DBNull.
                            If Not IsDBNull(rrcd0!IdAreaBil) Then !IdAreaBil = rrcd0!IdAreaBil
                            If Not IsDBNull(rrcd0!UnMisura) Then !UnMisura = rrcd0!UnMisura
                            If Not IsDBNull(rrcd0!Quant) Then !Quant = rrcd0!Quant
                            If Not IsDBNull(rrcd0!Price) Then !Price = rrcd0!Price
                            If Not IsDBNull(rrcd0!IdQuadro) Then !IdQuadro = rrcd0!IdQuadro
                            If Not IsDBNull(rrcd0!IdAreaEts) Then !IdAreaEts = rrcd0!IdAreaEts
                            If Not IsDBNull(rrcd0!IdGruppiEts) Then !IdGruppiEts = rrcd0!IdGruppiEts
                            If Not IsDBNull(rrcd0!IdBilETS) Then !IdBilETS = rrcd0!IdBilETS
                            If Not IsDBNull(rrcd0!IdEcon) Then !IdEcon = rrcd0!IdEcon
                            .Update()
                        End With
                    End If
                    rrcd1.Close()
                    rrcd0.Close()
                End If
                If IsLd("creadblocale") Then
                    If Passo_attuale + Passi < Creadblocale.ProgressBar1.Maximum Then
                        Passo_attuale = Passo_attuale + Passi
                    Else
                        Passo_attuale = 0
                    End If
                    Creadblocale.ProgressBar1.Value = Passo_attuale
                End If
                rrcd20.MoveNext()
            Loop

        End If
        rrcd20.Close()

        ' Fourth pass: accounts listed in bustetabellacontiutili, copied by the same
        ' missing-locally rule.
        sql = "SELECT idconto from bustetabellacontiutili "
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            Passo_attuale = 0
            If IsLd("creadblocale") Then
                Creadblocale.ProgressBar1.Value = 0

                Passi = rrcd20.RecordCount

                ' A single-row table sets the bar to 50, as in the earlier passes.
                If Passi = 1 Then
                    Creadblocale.ProgressBar1.Value = 50
                Else
                    Passi = Creadblocale.ProgressBar1.Maximum / Passi
                End If

            End If
            rrcd20.MoveFirst()
            Do While Not rrcd20.EOF
                If Not IsNt(rrcd20!IdConto) Then
                    sql = "Select * from Conti Where idconto = " & rrcd20!IdConto
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd1.Open(sql, cnd0, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF And Not rrcd0.EOF Then
                        With rrcd1
                            .AddNew()
                            !idconto = rrcd0!idconto
                            !NumeroConto = rrcd0!NumeroConto
                            !NomeConto = rrcd0!NomeConto
                            !IDTipoConto = rrcd0!IDTipoConto
                            !ContoReport = rrcd0!ContoReport
                            !idprogetto = rrcd0!idprogetto
                            !IdGruppoCoge = rrcd0!IdGruppoCoge
                            !idchiave = rrcd0!idchiave
                            !category = rrcd0!category
                            !Number = rrcd0!Number
                            !Descrizione = rrcd0!Descrizione
                            !idsede = rrcd0!idsede
                            !Idmastro = rrcd0!Idmastro
                            !ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                            !idsedelocale = rrcd0!idsedelocale
                            !idgruppi = rrcd0!idgruppi
                            !IdTitolo = rrcd0!IdTitolo
                            !FirstBudget = rrcd0!FirstBudget
                            !Revisions = rrcd0!Revisions
                            !Seleziona = 0
                            If Not IsDBNull(rrcd0!UnMisura) Then !UnMisura = rrcd0!UnMisura
                            If Not IsDBNull(rrcd0!Quant) Then !Quant = rrcd0!Quant
                            If Not IsDBNull(rrcd0!Price) Then !Price = rrcd0!Price
                            If Not IsDBNull(rrcd0!IdAreaBil) Then !IdAreaBil = rrcd0!IdAreaBil
                            If Not IsDBNull(rrcd0!IdQuadro) Then !IdQuadro = rrcd0!IdQuadro
                            If Not IsDBNull(rrcd0!IdAreaEts) Then !IdAreaEts = rrcd0!IdAreaEts
                            If Not IsDBNull(rrcd0!IdGruppiEts) Then !IdGruppiEts = rrcd0!IdGruppiEts
                            If Not IsDBNull(rrcd0!IdBilETS) Then !IdBilETS = rrcd0!IdBilETS
                            If Not IsDBNull(rrcd0!IdEcon) Then !IdEcon = rrcd0!IdEcon
                            .Update()
                        End With
                    End If
                    rrcd1.Close()
                    rrcd0.Close()
                End If
                If IsLd("creadblocale") Then
                    If Passo_attuale + Passi < Creadblocale.ProgressBar1.Maximum Then
                        Passo_attuale = Passo_attuale + Passi
                    Else
                        Passo_attuale = 0
                    End If
                    Creadblocale.ProgressBar1.Value = Passo_attuale
                End If
                rrcd20.MoveNext()
            Loop

        End If
        rrcd20.Close()

        ' con i tipi anagrafica va bene ho solo le sedi ene 13 locale , testati
        sql = "SELECT idconto from tipoanagrafica "
        ' Fifth pass: the accounts referenced by tipoanagrafica, copied by the same rule.
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            Passo_attuale = 0
            If IsLd("creadblocale") Then
                Creadblocale.ProgressBar1.Value = 0

                Passi = rrcd20.RecordCount
                If Passi = 1 Then
                    Creadblocale.ProgressBar1.Value = 50
                Else
                    Passi = Creadblocale.ProgressBar1.Maximum / Passi
                End If
            End If

            rrcd20.MoveFirst()
            Do While Not rrcd20.EOF
                If Not IsNt(rrcd20!IdConto) Then
                    sql = "Select * from Conti Where idconto = " & rrcd20!IdConto
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd1.Open(sql, cnd0, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF And Not rrcd0.EOF Then
                        With rrcd1
                            .AddNew()
                            !idconto = rrcd0!idconto
                            !NumeroConto = rrcd0!NumeroConto
                            !NomeConto = rrcd0!NomeConto
                            !IDTipoConto = rrcd0!IDTipoConto
                            !ContoReport = rrcd0!ContoReport
                            !idprogetto = rrcd0!idprogetto
                            !IdGruppoCoge = rrcd0!IdGruppoCoge
                            !idchiave = rrcd0!idchiave
                            !category = rrcd0!category
                            !Number = rrcd0!Number
                            !Descrizione = rrcd0!Descrizione
                            !idsede = rrcd0!idsede
                            !Idmastro = rrcd0!Idmastro
                            !ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                            !idsedelocale = rrcd0!idsedelocale
                            !idgruppi = rrcd0!idgruppi
                            !IdTitolo = rrcd0!IdTitolo
                            !FirstBudget = rrcd0!FirstBudget
                            !Revisions = rrcd0!Revisions
                            !Seleziona = 0
                            If Not IsDBNull(rrcd0!UnMisura) Then !UnMisura = rrcd0!UnMisura
                            If Not IsDBNull(rrcd0!Quant) Then !Quant = rrcd0!Quant
                            If Not IsDBNull(rrcd0!Price) Then !Price = rrcd0!Price
                            If Not IsDBNull(rrcd0!IdAreaBil) Then !IdAreaBil = rrcd0!IdAreaBil
                            If Not IsDBNull(rrcd0!IdQuadro) Then !IdQuadro = rrcd0!IdQuadro
                            If Not IsDBNull(rrcd0!IdAreaEts) Then !IdAreaEts = rrcd0!IdAreaEts
                            If Not IsDBNull(rrcd0!IdGruppiEts) Then !IdGruppiEts = rrcd0!IdGruppiEts
                            If Not IsDBNull(rrcd0!IdBilETS) Then !IdBilETS = rrcd0!IdBilETS
                            If Not IsDBNull(rrcd0!IdEcon) Then !IdEcon = rrcd0!IdEcon
                            .Update()
                        End With
                    End If
                    rrcd1.Close()
                    rrcd0.Close()
                End If
                If IsLd("creadblocale") Then
                    If Passo_attuale + Passi < Creadblocale.ProgressBar1.Maximum Then
                        Passo_attuale = Passo_attuale + Passi
                    Else
                        Passo_attuale = 0
                    End If
                    Creadblocale.ProgressBar1.Value = Passo_attuale
                End If
                rrcd20.MoveNext()
            Loop

        End If
        rrcd20.Close()

        'Qui Ho TabellaContiUtiliTransfersHq
        'questa va estratta in base allesporteazione delle sedi
        sql = "SELECT idconto from TabellaContiUtiliTransfersHq "
        ' Sixth pass: the accounts in TabellaContiUtiliTransfersHq. The whole table is read,
        ' without a branch filter.
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            Passo_attuale = 0
            If IsLd("creadblocale") Then
                Creadblocale.ProgressBar1.Value = 0

                Passi = rrcd20.RecordCount
                If Passi = 1 Then
                    Creadblocale.ProgressBar1.Value = 50
                Else
                    Passi = Creadblocale.ProgressBar1.Maximum / Passi
                End If
            End If

            rrcd20.MoveFirst()
            Do While Not rrcd20.EOF
                If Not IsNt(rrcd20!IdConto) Then
                    sql = "Select * from Conti Where idconto = " & rrcd20!IdConto
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd1.Open(sql, cnd0, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF And Not rrcd0.EOF Then
                        With rrcd1
                            .AddNew()
                            !idconto = rrcd0!idconto
                            !NumeroConto = rrcd0!NumeroConto
                            !NomeConto = rrcd0!NomeConto
                            !IDTipoConto = rrcd0!IDTipoConto
                            !ContoReport = rrcd0!ContoReport
                            !idprogetto = rrcd0!idprogetto
                            !IdGruppoCoge = rrcd0!IdGruppoCoge
                            !idchiave = rrcd0!idchiave
                            !category = rrcd0!category
                            !Number = rrcd0!Number
                            !Descrizione = rrcd0!Descrizione
                            !idsede = rrcd0!idsede
                            !Idmastro = rrcd0!Idmastro
                            !ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                            !idsedelocale = rrcd0!idsedelocale
                            !idgruppi = rrcd0!idgruppi
                            !IdTitolo = rrcd0!IdTitolo
                            !FirstBudget = rrcd0!FirstBudget
                            !Revisions = rrcd0!Revisions
                            !Seleziona = 0
                            If Not IsDBNull(rrcd0!IdAreaBil) Then !IdAreaBil = rrcd0!IdAreaBil
                            If Not IsDBNull(rrcd0!UnMisura) Then !UnMisura = rrcd0!UnMisura
                            If Not IsDBNull(rrcd0!Quant) Then !Quant = rrcd0!Quant
                            If Not IsDBNull(rrcd0!Price) Then !Price = rrcd0!Price
                            If Not IsDBNull(rrcd0!IdQuadro) Then !IdQuadro = rrcd0!IdQuadro
                            If Not IsDBNull(rrcd0!IdAreaEts) Then !IdAreaEts = rrcd0!IdAreaEts
                            If Not IsDBNull(rrcd0!IdGruppiEts) Then !IdGruppiEts = rrcd0!IdGruppiEts
                            If Not IsDBNull(rrcd0!IdBilETS) Then !IdBilETS = rrcd0!IdBilETS
                            If Not IsDBNull(rrcd0!IdEcon) Then !IdEcon = rrcd0!IdEcon
                            .Update()
                        End With
                    End If
                    rrcd1.Close()
                    rrcd0.Close()
                End If
                If IsLd("creadblocale") Then
                    If Passo_attuale + Passi < Creadblocale.ProgressBar1.Maximum Then
                        Passo_attuale = Passo_attuale + Passi
                    Else
                        Passo_attuale = 0
                    End If
                    Creadblocale.ProgressBar1.Value = Passo_attuale
                End If
                rrcd20.MoveNext()
            Loop
        End If
        rrcd20.Close()
        'questa è da rigenerare creando idnodpende nellese si esporta solo qualche sede
        sql = " select *  from contidipendenze"
        sql = sql & vbCrLf & " where "
        'se selezino tutte le sedi devo espotare tutte le dipendenze....
        sql = sql & vbCrLf & " idsede = " & C_Sede
        ' The export text for idsede is appended right after the idsede test, and the text for
        ' iddipendenza right after the iddipendenza test below.
        If ExportBranch And CondividiSedi = True Then
            sql = sql & StringaSedeExport("contidipendenze", "idsede", C_Sede)
        End If
        ' Links where C_Sede appears as the dependant branch qualify as well as links owned by it.
        sql = sql & vbCrLf & " or iddipendenza = " & C_Sede
        If ExportBranch And CondividiSedi = True Then
            sql = sql & StringaSedeExport("contidipendenze", "iddipendenza", C_Sede)
        End If
        ' With ExportArea the added clause reads "or ( idsede = C_Sede <area text> )", so the area
        ' condition is combined with the branch test inside those parentheses.
        If ExportArea Then sql = sql & vbCrLf & "  or ( idsede = " & C_Sede & " " & StringaSedeExportAreaGeo("contidipendenze", "iddipendenza") & " )"

        ' The handler is set again before the open. If this open fails, Err_ reports it and
        ' execution continues with the next statement.
        On Error GoTo Err_
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' A single Recordset object is reused for the link lookup and is opened and closed once
        ' per row.
        Dim Rec As New ADODB.Recordset
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            Passo_attuale = 0
            If IsLd("creadblocale") Then
                Creadblocale.ProgressBar1.Value = 0

                Passi = rrcd20.RecordCount
                If Passi = 1 Then
                    Creadblocale.ProgressBar1.Value = 50
                Else
                    Passi = Creadblocale.ProgressBar1.Maximum / Passi
                End If
            End If
            rrcd20.MoveFirst()
            Do While Not rrcd20.EOF
                ' A link is matched on idconto and idsede, and on iddipendenza only when
                ' IsNt(iddipendenza) is false. A source link whose dependant is IsNt therefore
                ' counts as present whenever any local link has the same account and branch.
                SqlDip = "select * from contidipendenze "
                SqlDip = SqlDip & " where idconto = " & rrcd20!IdConto
                SqlDip = SqlDip & " and idsede = " & rrcd20!idsede
                If Not IsNt(rrcd20!iddipendenza) Then
                    SqlDip = SqlDip & " and IDDipendenza = " & rrcd20!iddipendenza
                End If
                Rec.Open(SqlDip, cnd0, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Rec.EOF Then
                    ' A new link copies all three columns as they are, including an iddipendenza
                    ' that may be null.
                    Rec.AddNew()
                    Rec!IdConto = rrcd20!IdConto
                    Rec!idsede = rrcd20!idsede
                    Rec!iddipendenza = rrcd20!iddipendenza
                    Rec.Update()
                End If
                Rec.Close()


                ' After its link, the referenced account is copied by the same rule as the earlier
                ' passes, so it arrives too when it exists in the source and is missing locally.
                If Not IsNt(rrcd20!IdConto) Then
                    sql = "Select * from Conti Where idconto = " & rrcd20!IdConto
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd1.Open(sql, cnd0, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF And Not rrcd0.EOF Then
                        With rrcd1
                            .AddNew()
                            !idconto = rrcd0!idconto
                            !NumeroConto = rrcd0!NumeroConto
                            !NomeConto = rrcd0!NomeConto
                            !IDTipoConto = rrcd0!IDTipoConto
                            !ContoReport = rrcd0!ContoReport
                            !idprogetto = rrcd0!idprogetto
                            !IdGruppoCoge = rrcd0!IdGruppoCoge
                            !idchiave = rrcd0!idchiave
                            !category = rrcd0!category
                            !Number = rrcd0!Number
                            !Descrizione = rrcd0!Descrizione
                            !idsede = rrcd0!idsede
                            !Idmastro = rrcd0!Idmastro
                            !ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                            !idsedelocale = rrcd0!idsedelocale
                            !idgruppi = rrcd0!idgruppi
                            !IdTitolo = rrcd0!IdTitolo
                            !FirstBudget = rrcd0!FirstBudget
                            !Revisions = rrcd0!Revisions
                            !Seleziona = 0
                            If Not IsDBNull(rrcd0!UnMisura) Then !UnMisura = rrcd0!UnMisura
                            If Not IsDBNull(rrcd0!Quant) Then !Quant = rrcd0!Quant
                            If Not IsDBNull(rrcd0!Price) Then !Price = rrcd0!Price
                            If Not IsDBNull(rrcd0!IdAreaBil) Then !IdAreaBil = rrcd0!IdAreaBil
                            If Not IsDBNull(rrcd0!IdQuadro) Then !IdQuadro = rrcd0!IdQuadro
                            If Not IsDBNull(rrcd0!IdAreaEts) Then !IdAreaEts = rrcd0!IdAreaEts
                            If Not IsDBNull(rrcd0!IdGruppiEts) Then !IdGruppiEts = rrcd0!IdGruppiEts
                            If Not IsDBNull(rrcd0!IdBilETS) Then !IdBilETS = rrcd0!IdBilETS
                            If Not IsDBNull(rrcd0!IdEcon) Then !IdEcon = rrcd0!IdEcon
                            .Update()
                        End With
                    End If
                    rrcd1.Close()
                    rrcd0.Close()
                End If
                ' Progress advances once per link row, whether or not anything was inserted.
                If IsLd("creadblocale") Then
                    If Passo_attuale + Passi < Creadblocale.ProgressBar1.Maximum Then
                        Passo_attuale = Passo_attuale + Passi
                    Else
                        Passo_attuale = 0
                    End If
                    Creadblocale.ProgressBar1.Value = Passo_attuale
                End If
                rrcd20.MoveNext()
            Loop
        End If
        rrcd20.Close()
        ' cnd0 is closed only here, after every pass. Exit Sub keeps normal completion from
        ' falling into the handler.
        cnd0.Close()
        Exit Sub
Err_:
        ' Err_ shows the error text, then Resume Next continues with the statement after the one
        ' that failed, so the remaining steps still run after a failure.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module

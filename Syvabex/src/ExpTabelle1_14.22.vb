' Copies project rows from the database named by ApriDbSede.Nome_Db into a target database. Each
' copy is an INSERT ... SELECT built as text in Ssql and handed to CreaEseguiSpExport.
' Export_progetti runs three such statements in order. The first picks projects by the active
' export mode and C_Sede; the other two add projects that the target's PartitaDoppia rows point to
' but the target progetti table still lacks. Export_progettiarchivio then copies archive rows
' whose IdProgetto already exists in the target Progetti, so it needs the project rows to be there
' first. Both methods show SQL errors in a message box and carry on with the next statement.
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Nome_Database names the target database and C_Sede is the site id used by the filters;
    ''' neither is changed despite ByRef. The three statements must run in this order, because the
    ''' later ones skip ids already present in the target and so only add what the first one left
    ''' out.
    ''' </summary>
    Public Sub Export_progetti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error Resume Next

        ' This replaces the Resume Next above: from here any error jumps to L0, which shows it and
        ' resumes after the failing statement.
        On Error GoTo L0

        Err.Clear()

        ' Ssql is not a local variable, so it is cleared here to keep earlier text out of this
        ' statement. Each piece is appended after a vbCrLf, so the statement starts with a line
        ' break, which SQL Server ignores.
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO " & "[" & Nome_Database & "].[dbo].[progetti] ("


        ' INSERT ... SELECT pairs columns by position, so these 51 target columns must match the
        ' SELECT list below in count and order. Add or remove a column in both places.
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,TitoloBreve"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateProroga"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,Report"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,KindOfProject"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,PrimoReport"
        Ssql = Ssql & vbCrLf & " ,Revision"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IDConto2"
        Ssql = Ssql & vbCrLf & " ,IDConto3"
        Ssql = Ssql & vbCrLf & " ,IDConto4"
        Ssql = Ssql & vbCrLf & " ,IDConto5"
        Ssql = Ssql & vbCrLf & " ,IDConto6"
        Ssql = Ssql & vbCrLf & " ,IDConto7"
        Ssql = Ssql & vbCrLf & " ,IDConto8"
        Ssql = Ssql & vbCrLf & " ,IDConto9"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,IDConto10"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdDataBilancio"
        Ssql = Ssql & vbCrLf & " ,Infoeuro"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaVal"
        Ssql = Ssql & vbCrLf & " ,MesiExtra"
        Ssql = Ssql & vbCrLf & " ,IncLoco"
        Ssql = Ssql & vbCrLf & " ,DateReportLocked"
        Ssql = Ssql & vbCrLf & " ,NomeOld "
        Ssql = Ssql & vbCrLf & " ,TypeOld  "
        Ssql = Ssql & vbCrLf & " ,NumberOld  "
        Ssql = Ssql & vbCrLf & " ,IdAreaBilEts "
        Ssql = Ssql & vbCrLf & " ,IdWhat "
        Ssql = Ssql & vbCrLf & " ,UseDReport"
        Ssql = Ssql & vbCrLf & " ,UseDDoc"
        Ssql = Ssql & vbCrLf & " ,FieldPrev"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,TitoloBreve"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateProroga"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,Report"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,KindOfProject"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,PrimoReport"
        Ssql = Ssql & vbCrLf & " ,Revision"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IDConto2"
        Ssql = Ssql & vbCrLf & " ,IDConto3"
        Ssql = Ssql & vbCrLf & " ,IDConto4"
        Ssql = Ssql & vbCrLf & " ,IDConto5"
        Ssql = Ssql & vbCrLf & " ,IDConto6"
        Ssql = Ssql & vbCrLf & " ,IDConto7"
        Ssql = Ssql & vbCrLf & " ,IDConto8"
        Ssql = Ssql & vbCrLf & " ,IDConto9"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,IDConto10"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdDataBilancio"
        Ssql = Ssql & vbCrLf & " ,Infoeuro"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaVal"
        Ssql = Ssql & vbCrLf & " ,MesiExtra"
        Ssql = Ssql & vbCrLf & " ,IncLoco"
        Ssql = Ssql & vbCrLf & " ,DateReportLocked"
        Ssql = Ssql & vbCrLf & " ,NomeOld "
        Ssql = Ssql & vbCrLf & " ,TypeOld  "
        Ssql = Ssql & vbCrLf & " ,NumberOld  "
        Ssql = Ssql & vbCrLf & " ,IdAreaBilEts "
        Ssql = Ssql & vbCrLf & " ,IdWhat "
        Ssql = Ssql & vbCrLf & " ,UseDReport"
        Ssql = Ssql & vbCrLf & " ,UseDDoc"
        Ssql = Ssql & vbCrLf & " ,FieldPrev"
        ' Rows are read from ApriDbSede.Nome_Db and written to Nome_Database. Both names are
        ' pasted between brackets exactly as they are.
        Ssql = Ssql & vbCrLf & " from " & "[" & ApriDbSede.Nome_Db & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & " where "
        ' This parenthesis is closed after the mode branches, so the chosen mode's condition forms
        ' one group before the trailing OR on a fixed id.
        Ssql = Ssql & vbCrLf & " (  "

        ' The flags are tested in a fixed order and only the first true one shapes the filter:
        ' ExportField, then ExportCountry, then ExportBranch, then ExportArea, and otherwise the
        ' final Else. For example, with ExportField true and C_Sede = 5, the clause reads ( idsede
        ' = 5 and not (progetti.chiuso = 1) ) OR (id=10000001).
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
            ' C_Sede is a Double that concatenation turns into text; a whole value such as 5
            ' becomes 5.
            Ssql = Ssql & vbCrLf & " idsede = " & C_Sede
            Ssql = Ssql & vbCrLf & " and not (progetti.chiuso = 1) "
        Else
            If ExportCountry = True Then
                ' Country mode ignores C_Sede. It selects projects whose IdSede matches an
                ' elencosedi row with IdStato equal to Id_Stato. The outer table is named in full
                ' so the subquery correlates with the source progetti. Unlike the other modes, it
                ' adds no test on chiuso.
                Stringa = "  exists (Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[elencosedi] A"
                Stringa = Stringa & vbCrLf & " where  "
                Stringa = Stringa & vbCrLf & " (A.IdStato = " & Id_Stato & ") "
                Stringa = Stringa & vbCrLf & "AND ([" & ApriDbSede.Nome_Db & "].[dbo].[progetti].[IdSede] = A.idsede)"
                Stringa = Stringa & vbCrLf & ")"
                Ssql = Ssql & Stringa
            Else


                ' Branch mode builds exactly the same text as the final Else. SQL evaluates AND
                ' before OR, so each "and not (progetti.chiuso = 1)" binds to the exists term just
                ' before it rather than to the whole OR chain.
                If ExportBranch = True Then
                    Ssql = Ssql & vbCrLf & ""
                    Ssql = Ssql & vbCrLf & " idsede = " & C_Sede
                    ' The text StringaSedeExport returns for this table, column and site is
                    ' appended right after idsede = C_Sede, so it must read as a continuation of
                    ' that condition.
                    Ssql = Ssql & vbCrLf & StringaSedeExport("progetti", "idsede", C_Sede)
                    ' A project also qualifies when a ProgettiSedi row for the site links to it
                    ' through progetti.id = ProgettiSedi.idprogetto. ProgettiSedi carries no
                    ' database name, so it resolves in the current database of the connection
                    ' running the statement.
                    Ssql = Ssql & vbCrLf & "  or exists (select idprogetto from ProgettiSedi  where "
                    Ssql = Ssql & vbCrLf & " ( "
                    Ssql = Ssql & vbCrLf & " ( IdSede=" & C_Sede & ")"
                    Ssql = Ssql & vbCrLf & StringaSedeExport("ProgettiSedi", "idsede", C_Sede)
                    Ssql = Ssql & vbCrLf & " ) "

                    Ssql = Ssql & vbCrLf & " and (progetti.id = ProgettiSedi.idprogetto))"
                    Ssql = Ssql & vbCrLf & "   and not (progetti.chiuso = 1) "

                    ' A third way in is a ProgettiDipendenze row for the site whose id equals the
                    ' project id. It is likewise named without a database.
                    Ssql = Ssql & vbCrLf & "  or exists (select id from ProgettiDipendenze  where "
                    Ssql = Ssql & vbCrLf & " ( "
                    Ssql = Ssql & vbCrLf & " ( IdSede=" & C_Sede & ")"
                    Ssql = Ssql & vbCrLf & StringaSedeExport("ProgettiDipendenze", "idsede", C_Sede)
                    Ssql = Ssql & vbCrLf & " ) "
                    Ssql = Ssql & vbCrLf & " and (progetti.id = ProgettiDipendenze.id))"
                    Ssql = Ssql & vbCrLf & "   and not (progetti.chiuso = 1) "
                Else
                    ' Area mode differs from branch mode only in its extra site condition after
                    ' each IdSede test. That condition comes from StringaSedeExportAreaGeo, which
                    ' receives the table and column but not C_Sede.
                    If ExportArea = True Then
                        Ssql = Ssql & vbCrLf & ""
                        Ssql = Ssql & vbCrLf & "  idsede = " & C_Sede & " " & StringaSedeExportAreaGeo("Progetti", "idsede")
                        Ssql = Ssql & vbCrLf & "  or exists (select idprogetto from ProgettiSedi  where "
                        Ssql = Ssql & vbCrLf & " ( "
                        Ssql = Ssql & vbCrLf & " ( IdSede=" & C_Sede & ")"
                        Ssql = Ssql & vbCrLf & StringaSedeExportAreaGeo("ProgettiSedi", "idsede")
                        Ssql = Ssql & vbCrLf & " ) "

                        Ssql = Ssql & vbCrLf & " and (progetti.id = ProgettiSedi.idprogetto))"
                        Ssql = Ssql & vbCrLf & "   and not (progetti.chiuso = 1) "


                        Ssql = Ssql & vbCrLf & "  or exists (select id from ProgettiDipendenze  where "
                        Ssql = Ssql & vbCrLf & " ( "
                        Ssql = Ssql & vbCrLf & " ( IdSede=" & C_Sede & ")"
                        Ssql = Ssql & vbCrLf & StringaSedeExportAreaGeo("ProgettiDipendenze", "idsede")
                        Ssql = Ssql & vbCrLf & " ) "
                        Ssql = Ssql & vbCrLf & " and (progetti.id = ProgettiDipendenze.id))"
                        Ssql = Ssql & vbCrLf & "   and not (progetti.chiuso = 1) "
                    Else
                        ' This is the default when no flag is set. Its text is identical to branch
                        ' mode, so a change to one that is not copied to the other makes the two
                        ' modes select different rows.
                        Ssql = Ssql & vbCrLf & ""
                        Ssql = Ssql & vbCrLf & " idsede = " & C_Sede
                        Ssql = Ssql & vbCrLf & StringaSedeExport("progetti", "idsede", C_Sede)
                        Ssql = Ssql & vbCrLf & "  or exists (select idprogetto from ProgettiSedi  where "
                        Ssql = Ssql & vbCrLf & " ( "
                        Ssql = Ssql & vbCrLf & " ( IdSede=" & C_Sede & ")"
                        Ssql = Ssql & vbCrLf & StringaSedeExport("ProgettiSedi", "idsede", C_Sede)
                        Ssql = Ssql & vbCrLf & " ) "

                        Ssql = Ssql & vbCrLf & " and (progetti.id = ProgettiSedi.idprogetto))"
                        Ssql = Ssql & vbCrLf & "   and not (progetti.chiuso = 1) "


                        Ssql = Ssql & vbCrLf & "  or exists (select id from ProgettiDipendenze  where "
                        Ssql = Ssql & vbCrLf & " ( "
                        Ssql = Ssql & vbCrLf & " ( IdSede=" & C_Sede & ")"
                        Ssql = Ssql & vbCrLf & StringaSedeExport("ProgettiDipendenze", "idsede", C_Sede)
                        Ssql = Ssql & vbCrLf & " ) "
                        Ssql = Ssql & vbCrLf & " and (progetti.id = ProgettiDipendenze.id))"
                        Ssql = Ssql & vbCrLf & "   and not (progetti.chiuso = 1) "
                    End If
                End If
            End If
        End If

        ' This closes the group opened after where. The OR that follows sits outside it, so the
        ' row with id 10000001 is selected in every mode, whatever its site or chiuso value.
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & "   OR (id=10000001)"

        ' If this call raises an error, control passes to L0 and then resumes with the next line,
        ' so the later passes still run.
        CreaEseguiSpExport(Ssql)


        ' The second pass adds projects that the target's PartitaDoppia rows reference through
        ' idprogettorendiconto but that the first pass did not select, such as a closed project or
        ' one from another site. Only rows already in the target PartitaDoppia count, so that
        ' table needs its rows before this runs.
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO " & "[" & Nome_Database & "].[dbo].[progetti] ("


        ' This list has 50 columns. IdAreaBilEts is left out of both lists, so rows added by this
        ' pass get whatever the target table supplies for that column.
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,TitoloBreve"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateProroga"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,Report"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,KindOfProject"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,PrimoReport"
        Ssql = Ssql & vbCrLf & " ,Revision"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IDConto2"
        Ssql = Ssql & vbCrLf & " ,IDConto3"
        Ssql = Ssql & vbCrLf & " ,IDConto4"
        Ssql = Ssql & vbCrLf & " ,IDConto5"
        Ssql = Ssql & vbCrLf & " ,IDConto6"
        Ssql = Ssql & vbCrLf & " ,IDConto7"
        Ssql = Ssql & vbCrLf & " ,IDConto8"
        Ssql = Ssql & vbCrLf & " ,IDConto9"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,IDConto10"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdDataBilancio"
        Ssql = Ssql & vbCrLf & " ,Infoeuro"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaVal"
        Ssql = Ssql & vbCrLf & " ,MesiExtra"
        Ssql = Ssql & vbCrLf & " ,IncLoco"
        Ssql = Ssql & vbCrLf & " ,DateReportLocked"
        Ssql = Ssql & vbCrLf & " ,NomeOld "
        Ssql = Ssql & vbCrLf & " ,TypeOld  "
        Ssql = Ssql & vbCrLf & " ,NumberOld  "
        Ssql = Ssql & vbCrLf & " ,IdWhat "
        Ssql = Ssql & vbCrLf & " ,UseDReport"
        Ssql = Ssql & vbCrLf & " ,UseDDoc"
        Ssql = Ssql & vbCrLf & " ,FieldPrev"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,TitoloBreve"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateProroga"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,Report"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,KindOfProject"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,PrimoReport"
        Ssql = Ssql & vbCrLf & " ,Revision"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IDConto2"
        Ssql = Ssql & vbCrLf & " ,IDConto3"
        Ssql = Ssql & vbCrLf & " ,IDConto4"
        Ssql = Ssql & vbCrLf & " ,IDConto5"
        Ssql = Ssql & vbCrLf & " ,IDConto6"
        Ssql = Ssql & vbCrLf & " ,IDConto7"
        Ssql = Ssql & vbCrLf & " ,IDConto8"
        Ssql = Ssql & vbCrLf & " ,IDConto9"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,IDConto10"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdDataBilancio"
        Ssql = Ssql & vbCrLf & " ,Infoeuro"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaVal"
        Ssql = Ssql & vbCrLf & " ,MesiExtra"
        Ssql = Ssql & vbCrLf & " ,IncLoco"
        Ssql = Ssql & vbCrLf & " ,DateReportLocked"
        Ssql = Ssql & vbCrLf & " ,NomeOld "
        Ssql = Ssql & vbCrLf & " ,TypeOld  "
        Ssql = Ssql & vbCrLf & " ,NumberOld  "
        Ssql = Ssql & vbCrLf & " ,IdWhat "
        Ssql = Ssql & vbCrLf & " ,UseDReport"
        Ssql = Ssql & vbCrLf & " ,UseDDoc"
        Ssql = Ssql & vbCrLf & " ,FieldPrev "
        ' The source table is the same as in the first pass. The correlated subqueries below refer
        ' to it by its full three-part name, because they sit inside tables from the target
        ' database.
        Ssql = Ssql & vbCrLf & " from " & "[" & ApriDbSede.Nome_Db & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & " where "


        ' A source project qualifies when at least one target PartitaDoppia row points to its id.
        Ssql = Ssql & vbCrLf & " Exists ( select idprogettorendiconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[PartitaDoppia]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idprogettorendiconto = [" & ApriDbSede.Nome_Db & "].[dbo].[progetti].id"
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " AND "
        ' This guard skips any id already in the target progetti, including ids inserted by the
        ' first pass, so this pass never inserts an id that is already there.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " id  = [" & ApriDbSede.Nome_Db & "].[dbo].[progetti].id"
        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpExport(Ssql)


        ' The third pass has the same text as the second apart from letter case and spacing. Its
        ' NOT EXISTS guard means it only adds ids that are still referenced by PartitaDoppia and
        ' still absent from the target when it runs.
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO " & "[" & Nome_Database & "].[dbo].[progetti] ("


        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,TitoloBreve"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateProroga"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,Report"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,KindOfProject"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,PrimoReport"
        Ssql = Ssql & vbCrLf & " ,Revision"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IDConto2"
        Ssql = Ssql & vbCrLf & " ,IDConto3"
        Ssql = Ssql & vbCrLf & " ,IDConto4"
        Ssql = Ssql & vbCrLf & " ,IDConto5"
        Ssql = Ssql & vbCrLf & " ,IDConto6"
        Ssql = Ssql & vbCrLf & " ,IDConto7"
        Ssql = Ssql & vbCrLf & " ,IDConto8"
        Ssql = Ssql & vbCrLf & " ,IDConto9"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,IDConto10"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdDataBilancio"
        Ssql = Ssql & vbCrLf & " ,Infoeuro"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaVal"
        Ssql = Ssql & vbCrLf & " ,MesiExtra"
        Ssql = Ssql & vbCrLf & " ,IncLoco"
        Ssql = Ssql & vbCrLf & " ,DateReportLocked"
        Ssql = Ssql & vbCrLf & " ,NomeOld "
        Ssql = Ssql & vbCrLf & " ,TypeOld  "
        Ssql = Ssql & vbCrLf & " ,NumberOld  "
        Ssql = Ssql & vbCrLf & " ,IdWhat "
        Ssql = Ssql & vbCrLf & " ,UseDReport"
        Ssql = Ssql & vbCrLf & " ,UseDDoc"
        Ssql = Ssql & vbCrLf & " ,FieldPrev"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,TitoloBreve"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateProroga"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,Report"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,KindOfProject"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,PrimoReport"
        Ssql = Ssql & vbCrLf & " ,Revision"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IDConto2"
        Ssql = Ssql & vbCrLf & " ,IDConto3"
        Ssql = Ssql & vbCrLf & " ,IDConto4"
        Ssql = Ssql & vbCrLf & " ,IDConto5"
        Ssql = Ssql & vbCrLf & " ,IDConto6"
        Ssql = Ssql & vbCrLf & " ,IDConto7"
        Ssql = Ssql & vbCrLf & " ,IDConto8"
        Ssql = Ssql & vbCrLf & " ,IDConto9"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,IDConto10"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdDataBilancio"
        Ssql = Ssql & vbCrLf & " ,Infoeuro"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaVal"
        Ssql = Ssql & vbCrLf & " ,MesiExtra"
        Ssql = Ssql & vbCrLf & " ,IncLoco"
        Ssql = Ssql & vbCrLf & " ,DateReportLocked"
        Ssql = Ssql & vbCrLf & " ,NomeOld "
        Ssql = Ssql & vbCrLf & " ,TypeOld  "
        Ssql = Ssql & vbCrLf & " ,NumberOld  "
        Ssql = Ssql & vbCrLf & " ,IdWhat "
        Ssql = Ssql & vbCrLf & " ,UseDReport"
        Ssql = Ssql & vbCrLf & " ,UseDDoc"
        Ssql = Ssql & vbCrLf & " ,FieldPrev"
        Ssql = Ssql & vbCrLf & " from " & "[" & ApriDbSede.Nome_Db & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & " where "

        Ssql = Ssql & vbCrLf & " Exists ( select idprogettorendiconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[PartitaDoppia]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idprogettorendiconto = [" & ApriDbSede.Nome_Db & "].[dbo].[progetti].id"
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID  = [" & ApriDbSede.Nome_Db & "].[dbo].[progetti].id"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        ' Exit Sub keeps the normal path from falling into the handler below.
        Exit Sub
' All three statements share this handler. It shows the error text, and Resume Next continues
' after the statement that failed, so one failed insert does not stop the later ones and the
' caller is not told of the failure.
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies archive rows only for projects already present in the target Progetti, so it must run
    ''' after Export_progetti. It first tries to add the QuotaDonor and QuotaOng columns to
    ''' progettiarchivio.
    ''' </summary>
    Public Sub Export_progettiarchivio(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error Resume Next

        ' Each ALTER TABLE runs under Resume Next, so an error such as the column already existing
        ' is ignored and the method goes on. The table is named without a database and the command
        ' runs on cn, so it changes progettiarchivio in whatever database cn is connected to.
        sql = "alter table progettiarchivio ADD"
        sql = sql & vbCrLf & " QuotaDonor decimal(18, 2) NULL"
        cn.Execute(sql)

        ' Resume Next is set again here, so the second column is attempted whether or not the
        ' first ALTER succeeded.
        On Error Resume Next
        sql = "alter table progettiarchivio ADD"
        sql = sql & vbCrLf & " QuotaOng decimal (18, 2) NULL"
        cn.Execute(sql)


        ' From here errors go to L0 instead of being ignored.
        On Error GoTo L0

        Err.Clear()


        ' ID is left out of both lists, so each target row's id is whatever the target table
        ' supplies, not the source value. IdProgetto is copied, which keeps the link to the
        ' project row.
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO " & "[" & Nome_Database & "].[dbo].[progettiarchivio] ("

        ' These 29 columns are paired by position with the SELECT list below. QuotaDonor is the
        ' column the ALTER above adds.
        Ssql = Ssql & vbCrLf & "idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,LineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,AmmontareTotale"
        Ssql = Ssql & vbCrLf & " ,ContributoEF"
        Ssql = Ssql & vbCrLf & " ,IdDatePresentazione"
        Ssql = Ssql & vbCrLf & " ,IdDateContratto"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,idSottoSettore"
        Ssql = Ssql & vbCrLf & " ,TipoProgetto"
        Ssql = Ssql & vbCrLf & " ,Obiettivi"
        Ssql = Ssql & vbCrLf & " ,Risultati"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede1"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,PartnersContribution"
        Ssql = Ssql & vbCrLf & " ,PercOng"
        Ssql = Ssql & vbCrLf & " ,ContributoONG"
        Ssql = Ssql & vbCrLf & " ,BudgetV "
        Ssql = Ssql & vbCrLf & " , TassoB  "
        Ssql = Ssql & vbCrLf & " , QuotaDonor "

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "


        Ssql = Ssql & vbCrLf & "idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,LineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,AmmontareTotale"
        Ssql = Ssql & vbCrLf & " ,ContributoEF"
        Ssql = Ssql & vbCrLf & " ,IdDatePresentazione"
        Ssql = Ssql & vbCrLf & " ,IdDateContratto"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,idSottoSettore"
        Ssql = Ssql & vbCrLf & " ,TipoProgetto"
        Ssql = Ssql & vbCrLf & " ,Obiettivi"
        Ssql = Ssql & vbCrLf & " ,Risultati"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede1"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,PartnersContribution"
        Ssql = Ssql & vbCrLf & " ,PercOng"
        Ssql = Ssql & vbCrLf & " ,ContributoONG"
        Ssql = Ssql & vbCrLf & " ,BudgetV "
        Ssql = Ssql & vbCrLf & " ,TassoB  "
        Ssql = Ssql & vbCrLf & " ,QuotaDonor "


        ' Rows are read from the source database's progettiarchivio.
        Ssql = Ssql & vbCrLf & " from " & "[" & ApriDbSede.Nome_Db & "].[dbo].[progettiarchivio]"
        Ssql = Ssql & vbCrLf & " where "


        ' Only archive rows whose IdProgetto matches an id in the target Progetti are copied.
        ' Nothing here checks the target progettiarchivio, so each call inserts every matching row
        ' again.
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[progettiarchivio].IdProgetto"
        Ssql = Ssql & vbCrLf & " ) "


        CreaEseguiSpExport(Ssql)

        Exit Sub
' This is the same handler as in Export_progetti. After showing the message it resumes after the
' failed line, which here reaches Exit Sub.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub



End Module
